' Read-only view model for one history entry. It exposes the entry's user, modification time,
' document number and the icon of its mapped status, and loads the full evaluation of that entry
' on request.
Imports System.Windows.Media
Imports VelneZa.AdvancedEvaluation.Models
Imports WPFCommon

Namespace AdvancedEvaluation
  Public Class HistoryEntryViewModel
    Private _model As VelneZa.AdvancedEvaluation.Models.HistoryEntry

    Public Sub New(inModel As VelneZa.AdvancedEvaluation.Models.HistoryEntry)
      _model = inModel
    End Sub

    Public ReadOnly Property UserName As String
      Get
        Return _model.User
      End Get
    End Property

    Public ReadOnly Property Time As Date
      Get
        Return _model.LModTime
      End Get
    End Property

    Public ReadOnly Property DocumentNumber As String
      Get
        Return _model.DocumentNumber
      End Get
    End Property

    Public ReadOnly Property Flag As ImageSource
      Get
        ' The status list is fetched on every read. A status id that is not in the list yields no
        ' image.
        Dim statusList = VelneZa.Evaluation.DocCmt.GetStatusList()
        If (statusList.ContainsKey(_model.MappedStatusId)) Then
          Return WPFCommon.ImageConverter.ConvertImgToImageSource(statusList(_model.MappedStatusId).IconImage)
        End If
        Return Nothing
      End Get
    End Property

    Public Function GetCompleteHistory(docId As Long) As EvaluationViewModel
      ' The loaded evaluation is wrapped in Evaluation mode; if the model returns Nothing, Nothing
      ' is passed on.
      Dim evalModel = _model.GetCompleteHistory(docId)

      If (evalModel IsNot Nothing) Then
        Return New EvaluationViewModel(evalModel, BaseFieldViewModel.Mode.Evaluation)
      Else
        Return Nothing
      End If
    End Function
  End Class
End Namespace
