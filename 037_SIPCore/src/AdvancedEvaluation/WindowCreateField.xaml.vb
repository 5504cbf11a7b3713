' Dialog for creating a new field, bound to a new CreateFieldViewModel. Create closes it with
' DialogResult True and Cancel closes it with False, for the caller to read.
Imports System.Windows

Namespace AdvancedEvaluation
  Public Class WindowCreateField
    Public Sub New()
      InitializeComponent()

      DataContext = New CreateFieldViewModel()
      Title = LngSelect.LocalisationDb.GetLng(7309L)
    End Sub

#Region "UI Events"
    Private Sub hlCreate_Click(sender As Object, e As RoutedEventArgs)
      DialogResult = True
      Close()
    End Sub

    Private Sub hlCancel_Click(sender As Object, e As RoutedEventArgs)
      DialogResult = False
      Close()
    End Sub
#End Region
  End Class
End Namespace
