Imports System.Collections.ObjectModel
Imports SIP.Core.Tasks
Imports VelneZa.Tasks.Items
Imports WPFCommon

Namespace Tasks
Public Class TaskAssignWindowViewModel
    Inherits BaseViewModel

    Private _selDocIds() As Integer
    Public Property TaskStatusSelectedCommand As RelayCommand2 = New RelayCommand2(AddressOf TaskStatusSelected, Function() _selDocIds IsNot Nothing AndAlso _selDocIds.Any())
    Public Property ShowTaskStatusDetailsCommand As RelayCommand2 = New RelayCommand2(AddressOf ShowTaskStatusDetails, Function() _selDocIds IsNot Nothing AndAlso _selDocIds.Any())

    Public Property TaskItemResults As New ObservableCollection(Of TaskItemResult)

    Private Sub TaskStatusSelected(ByVal obj As Object)

        'Zu-/Abgang übernehmen
        Dim params = DirectCast(obj, WPFCommon.TowCommandBindingParameter)
        Dim taskStatus = DirectCast(params.Property1, TaskStatusViewModel)
        Dim selectedTask = DirectCast(params.Property2, TaskViewModel)

        ' Clicking the status that is already current does nothing, so no item is sent twice.
        If taskStatus.Highlight Then Return

        ' Add new TaskItem for Doc
        Dim newTaskSelected = True
        For Each statusVm In selectedTask.TaskStatus
            If statusVm.Highlight Then
                newTaskSelected = False
            End If
        Next
        If newTaskSelected Then

            VelneZa.Tasks.Items.ItemManager.AddNewSimpleTaskItem(selectedTask.Id, _selDocIds, taskStatus.Id)
        Else
            VelneZa.Tasks.Items.ItemManager.ModifySimpleTaskItem(selectedTask.Id, _selDocIds, taskStatus.Id)
        End If
        ' Afterwards exactly one status of the task is highlighted, the one just applied.
        For Each statusVm In selectedTask.TaskStatus   'andere auf unselected setzen
            statusVm.Highlight = False
        Next
        taskStatus.Highlight = True     'Wenn nur über TaskManager der Status gesetzt wird, muss isSelected vorher auf false gesetzt werden
    End Sub

    Private Sub ShowTaskStatusDetails(ByVal obj As Object)
        Throw New NotImplementedException()
    End Sub

    Public Sub SetSelDocIds(ByVal docIds() As Integer)
        _selDocIds = docIds
        Dim result As New List(Of TaskItemResult)
        ' The item list is filled only for a single document; for none or several it is left
        ' empty.
        If _selDocIds IsNot Nothing AndAlso _selDocIds.Length = 1 Then
            result = VelneZa.Tasks.Items.ItemManager.GetTaskItemResult(_selDocIds(0))
        End If

        SetTaskItemResult(result)
    End Sub

    Private Sub SetTaskItemResult(ByVal result As List(Of VelneZa.Tasks.Items.TaskItemResult))
        Dim newCollection As New ObservableCollection(Of TaskItemResult)
        For Each item In result
            newCollection.Add(item)
        Next
        ' The auto-property raises no change event, so the view learns of the new collection only
        ' through the call below.
        TaskItemResults = newCollection
        OnPropertyChanged("TaskItemResults")
    End Sub
End Class
End Namespace
