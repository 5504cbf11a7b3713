' Window code-behind that uses the given view model as its DataContext.
Namespace Analyse.Applicant
Public Class ApplicantOverviewWindow


  Public Sub New(ByVal viewModel As ApplicantOverviewViewModel)
	InitializeComponent()
	Me.DataContext = viewModel
  End Sub

End Class
End Namespace
