' Lets the user put the currently selected documents into a status of a task, and lists the
' task-item results already recorded for a single document. SetSelDocIds must run first: it stores
' the ids that both commands act on, and the commands are enabled only while that selection is
' non-empty. A status click adds or modifies the documents' task item and moves the Highlight
' marker within that task. The details command shows one result row in a message box.
Imports System.Collections.ObjectModel
Imports SIP.Core.Tasks
Imports VelneZa.Tasks.Items
Imports WPFCommon

Namespace Tasks
Public Class TaskAssignWindowViewModel
    Inherits BaseViewModel

    Private _selDocIds() As Integer
    ''' <summary>
    ''' Both commands stay disabled until SetSelDocIds has stored at least one id.
    ''' </summary>
    Public Property TaskStatusSelectedCommand As RelayCommand2 = New RelayCommand2(AddressOf TaskStatusSelected, Function() _selDocIds IsNot Nothing AndAlso _selDocIds.Any())
    Public Property ShowTaskStatusDetailsCommand As RelayCommand2 = New RelayCommand2(AddressOf ShowTaskStatusDetails, Function() _selDocIds IsNot Nothing AndAlso _selDocIds.Any())

    Public Property TaskItemResults As New ObservableCollection(Of TaskItemResult)

    Private Sub TaskStatusSelected(ByVal obj As Object)

        'Zu-/Abgang übernehmen
        Dim params = DirectCast(obj, WPFCommon.TowCommandBindingParameter)
        Dim taskStatus = DirectCast(params.Property1, TaskStatusViewModel)
        Dim selectedTask = DirectCast(params.Property2, TaskViewModel)

        ' Clicking the status that is already highlighted changes nothing and writes nothing.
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
        For Each statusVm In selectedTask.TaskStatus   'andere auf unselected setzen
            statusVm.Highlight = False
        Next
        taskStatus.Highlight = True     'Wenn nur über TaskManager der Status gesetzt wird, muss isSelected vorher auf false gesetzt werden
    End Sub

    ''' <summary>
    ''' The tasks whose statuses the window offers, by name.
    ''' </summary>
    Public ReadOnly Property Tasks As List(Of TaskViewModel)
        Get
            ' The list is built once, on first read, and sorted by name; tasks added later are not
            ' picked up.
            If _tasks Is Nothing Then
                _tasks = (From t In VelneZa.Tasks.TaskManager.GetTaskList().Values Order By t.Name Select New TaskViewModel(t)).ToList
            End If
            Return _tasks
        End Get
    End Property
    Private _tasks As List(Of TaskViewModel)

    ''' <summary>
    ''' Shows how the first selected document stands in the task of a TaskItemResult row: its
    ''' status, the status comment, when it was set and changed, and the comments of the source tasks.
    ''' </summary>
    Private Sub ShowTaskStatusDetails(ByVal obj As Object)
        Dim result = DirectCast(obj, TaskItemResult)
        Dim prj = VelneZa.Projects.ProjectManager.ActiveProject
        ' Only the first selected document is looked up; when there is no active project, the id 0
        ' is passed.
        Dim item = ItemManager.GetPatentUserTaskItem(result.TaskId, If(prj Is Nothing, 0, prj.Id), _selDocIds(0))
        Dim stat = VelneZa.Tasks.TaskStatusManager.GetTaskStatus(result.StatId)
        ' A missing status leaves the text empty, so only the item details, if there are any, are
        ' shown.
        Dim txt As String = If(stat Is Nothing, "", stat.Text)
        If item IsNot Nothing Then
            txt &= vbCrLf & item.StatCmt & vbCrLf & item.CreateStamp.Time.ToString() & " / " & item.LModStamp.Time.ToString()
            For Each c In item.Comments
                txt &= vbCrLf & c.Task & " (" & c.User & "): " & c.Cmt
            Next
        End If
        System.Windows.MessageBox.Show(txt)
    End Sub

    Public Sub SetSelDocIds(ByVal docIds() As Integer)
        _selDocIds = docIds
        Dim result As New List(Of TaskItemResult)
        ' Results are loaded only when exactly one document is selected; none or several give an
        ' empty list, which clears the rows shown.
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
        ' The property raises no change itself, so the new collection is announced explicitly.
        TaskItemResults = newCollection
        OnPropertyChanged("TaskItemResults")
    End Sub
End Class
End Namespace
