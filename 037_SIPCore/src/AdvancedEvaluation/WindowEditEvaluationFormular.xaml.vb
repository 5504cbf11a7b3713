' Window for editing an evaluation form, bound to the shared EditEvaluationViewModel instance.
Namespace AdvancedEvaluation
  Public Class WindowEditEvaluationFormular
    Public Sub New(inEvaluation As EvaluationViewModel)
      InitializeComponent()

      ' The evaluation is placed in the shared instance before binding, so any window bound to
      ' that instance shows the evaluation passed in last.
      EditEvaluationViewModel.Instance.Evaluation = inEvaluation

      ' Datakontext der EditEvaluationViewModel
      DataContext = EditEvaluationViewModel.Instance

      Title = LngSelect.LocalisationDb.GetLng(7152L)
      Icon = WPFCommon.ImageConverter.ConvertImgToImageSource(My.Resources.SIP.ToBitmap())
    End Sub
  End Class
End Namespace
