' Wraps a task model for binding, turning user ids into names and status ids into status view
' models. The status collection is built once in the constructor, in the order given by sorting
' the status view models.
Imports WPFCommon
Imports VelneZa.Tasks.Research
Imports System.Collections.ObjectModel

Namespace Tasks
Public Class BaseTaskViewModel 
    Inherits BaseViewModel

    Protected _model As VelneZa.Tasks.BaseTask
    Protected _taskStatus As ObservableCollection(Of TaskStatusViewModel)

    Public Sub New(inModel As VelneZa.Tasks.BaseTask)
        _model = inModel
        _taskStatus = New ObservableCollection(Of TaskStatusViewModel)

        ' Sorting happens in a plain List because ObservableCollection has no Sort. It relies on
        ' TaskStatusViewModel's own comparison.
        Dim statusList As New List(Of TaskStatusViewModel)
        For Each statId In _model.Status
            statusList.Add(New TaskStatusViewModel(VelneZa.Tasks.TaskStatusManager.GetTaskStatus(statId)))
        Next

        statusList.Sort()
        For Each stat In statusList
            _taskStatus.Add(stat)
        Next
    End Sub

    Public ReadOnly Property Id() As Integer
        Get
            Return _model.Id
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return _model.Name
        End Get
    End Property


    Public ReadOnly Property CreationUserName() As String
        Get
            ' A user id that cannot be resolved yields the fixed text "Unknown user" instead of
            ' Nothing.
            Dim userModel As VelneZa.User.Model = VelneZa.NetworkGroups.Manager.GetUser(_model.CreationUser)
            If userModel IsNot Nothing Then
                Return userModel.Name
            Else
                Return "Unknown user"
            End If
        End Get
    End Property

    Public ReadOnly Property CreationTime() As Date
        Get
            Return _model.Creation
        End Get
    End Property

    Public ReadOnly Property LastModifiedUserName() As String
        Get
            Dim userModel As VelneZa.User.Model = VelneZa.NetworkGroups.Manager.GetUser(_model.LastModifiyUser)
            If userModel IsNot Nothing Then
                Return userModel.Name
            Else
                Return "Unknown user"
            End If
        End Get
    End Property

    Public ReadOnly Property LastModifiedTime() As Date
        Get
            Return _model.LastModified
        End Get
    End Property

	''' <summary>
	''' Read from the model on every call.
	''' </summary>
	Public ReadOnly Property TaskStatusIds() As List(Of Long)
		Get
			Return _model.Status
		End Get
	End Property

	''' <summary>
	''' Built once in the constructor, so later changes to the model's status ids are not reflected
	''' here, unlike TaskStatusIds.
	''' </summary>
	Public ReadOnly Property TaskStatus() As ObservableCollection(Of TaskStatusViewModel)
		Get
			Return _taskStatus
		End Get
	End Property
End Class
End Namespace
