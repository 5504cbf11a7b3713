' Window that hosts a ShowEvaluationViewModel and hands it the window's Close method as
' CloseAction, so the view model can close the window.
Namespace AdvancedEvaluation
  Public Class WindowShowEvaluation
    Public Sub New(ByVal viewModel As ShowEvaluationViewModel)
      InitializeComponent()

      viewModel.CloseAction = AddressOf Me.Close

      DataContext = viewModel
    End Sub

    ''' <summary>
    ''' Starts the view model's background reload and returns the same view model at once, before
    ''' the new data has arrived.
    ''' </summary>
    Public Function RefreshData() As ShowEvaluationViewModel
      Dim viewModel = DirectCast(DataContext, ShowEvaluationViewModel)
      viewModel.RefreshData()

      Return viewModel
    End Function

    Public Sub UpdateData(ByVal viewModel As ShowEvaluationViewModel)
      ' When another view model is swapped in, CloseAction is wired again so the new one can close
      ' this window.
      viewModel.CloseAction = AddressOf Me.Close

      DataContext = viewModel
    End Sub
  End Class
End Namespace
