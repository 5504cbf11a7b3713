' View model for a flag that maps a point range to a status from the evaluation status list.
' FromPoints and ToPoints are stored as the model's StartValue and EndValue, and every edit is
' written straight through to the Flag model.
Imports VelneZa.Evaluation
Imports VelneZa.AdvancedEvaluation.Models

Namespace AdvancedEvaluation
  Public Class FlagViewModel
    Inherits WPFCommon.BaseViewModel


    Private _model As Flag
    Private _parent As EvaluationViewModel

    Private _mappedStatus As Evaluation.StatusViewModel

    Public Sub New(inParent As EvaluationViewModel, inModel As Flag)
      _parent = inParent
      _model = inModel

      ' If the stored status id is not in the current status list, SelectedStatus stays Nothing
      ' and the model's id is left unchanged.
      Dim statusList = VelneZa.Evaluation.DocCmt.GetStatusList()
      If (statusList.ContainsKey(_model.MappedStatusId)) Then
        SelectedStatus = New Evaluation.StatusViewModel(statusList(_model.MappedStatusId))
      End If
    End Sub

    Public ReadOnly Property Id As Long
      Get
        Return _model.Id
      End Get
    End Property

    Public Property SelectedStatus As Evaluation.StatusViewModel
      Get
        Return _mappedStatus
      End Get
      Set(ByVal value As Evaluation.StatusViewModel)
        _mappedStatus = value

        OnPropertyChanged("SelectedStatus")

        ' Setting the selection to Nothing keeps the previous MappedStatusId in the model.
        If (SelectedStatus IsNot Nothing) Then _model.MappedStatusId = SelectedStatus.Id
      End Set
    End Property

    Public Property FromPoints As Long
      Get
        Return _model.StartValue
      End Get
      Set(value As Long)
        _model.StartValue = value
        OnPropertyChanged("FromPoints")
      End Set
    End Property

    Public Property ToPoints As Long
      Get
        Return _model.EndValue
      End Get
      Set(value As Long)
        _model.EndValue = value
        OnPropertyChanged("ToPoints")
      End Set
    End Property
  End Class
End Namespace
