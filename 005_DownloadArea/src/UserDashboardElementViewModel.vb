' Dashboard element listing the current user's subscribed tasks, split into tasks that still have
' new patents and tasks that do not. Refresh starts a background thread that fetches the user's
' task-project status rows and groups them into one TaskProjectChildViewModel per task and
' project. It then sorts those items by task name and fills NewTasks and DoneTasks. Two expanded
' flags each drive three visibility properties and are flipped by toggle commands. The commands
' that act on a task or status start inav for its project and task before asking for the patents
' to show.
Imports System.ComponentModel
Imports VelneZa
Imports VelneZa.Tasks
Imports WPFCommon
Imports SIP.Core.Tasks
Imports System.Windows

Public Class UserDashboardElementViewModel
    Inherits BaseDashboardElementViewModel

#Region "Fields"
    Private _newTasks As ThreadsafeObservableCollection(Of TaskProjectChildViewModel)
    Private _doneTasks As ThreadsafeObservableCollection(Of TaskProjectChildViewModel)
    ''' <summary>
    ''' New tasks start expanded and done tasks collapsed; each flag feeds three Visibility
    ''' properties that its toggle notifies together.
    ''' </summary>
    Private _isNewTasksExpanded As Boolean = True
    Private _isDoneTasksExpanded As Boolean = False
#End Region

#Region "Constructor"
    Public Sub New()
        _newTasks = New ThreadsafeObservableCollection(Of TaskProjectChildViewModel)
        _doneTasks = New ThreadsafeObservableCollection(Of TaskProjectChildViewModel)
    End Sub
#End Region

#Region "Properties"
    Public ReadOnly Property NewTasks As ThreadsafeObservableCollection(Of TaskProjectChildViewModel)
        Get
            Return _newTasks
        End Get
    End Property

    Public ReadOnly Property DoneTasks As ThreadsafeObservableCollection(Of TaskProjectChildViewModel)
        Get
            Return _doneTasks
        End Get
    End Property

    Public ReadOnly Property NewTasksVisibility As Visibility
        Get
            If Me._isNewTasksExpanded Then
                Return Visibility.Visible
            Else
                Return Visibility.Collapsed
            End If
        End Get
    End Property

    ''' <summary>
    ''' Opposite of NewTasksVisibility: the expand control shows only while the list is collapsed,
    ''' while the reduce control follows the list itself.
    ''' </summary>
    Public ReadOnly Property ExpandNewTasksVisibility As Visibility
        Get
            If Me._isNewTasksExpanded Then
                Return Visibility.Collapsed
            Else
                Return Visibility.Visible
            End If
        End Get
    End Property

    Public ReadOnly Property ReduceNewTasksVisibility As Visibility
        Get
            If Me._isNewTasksExpanded Then
                Return Visibility.Visible
            Else
                Return Visibility.Collapsed
            End If
        End Get
    End Property

    Public ReadOnly Property DoneTasksVisibility As Visibility
        Get
            If Me._isDoneTasksExpanded Then
                Return Visibility.Visible
            Else
                Return Visibility.Collapsed
            End If
        End Get
    End Property
    Public ReadOnly Property ExpandDoneTasksVisibility As Visibility
        Get
            If Me._isDoneTasksExpanded Then
                Return Visibility.Collapsed
            Else
                Return Visibility.Visible
            End If
        End Get
    End Property
    Public ReadOnly Property ReduceDoneTasksVisibility As Visibility
        Get
            If Me._isDoneTasksExpanded Then
                Return Visibility.Visible
            Else
                Return Visibility.Collapsed
            End If
        End Get
    End Property
#End Region

#Region "Commands"
    Public Property ShowNewPatentsCommand() As RelayCommand2 = New RelayCommand2(AddressOf ShowNewPatents)
    Public Property ToggleNewTasksVisibilityCommand() As RelayCommand = New RelayCommand(Sub() ToggleNewTasksVisibility())
    Public Property ToggleDoneTasksVisibilityCommand() As RelayCommand = New RelayCommand(Sub() ToggleDoneTasksVisibility())

#End Region

#Region "Command Methods"
    ''' <summary>
    ''' starts inav for the selected task and project and
    ''' shows the new patents for the given task
    ''' </summary>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Private Sub ShowNewPatents(ByVal value As Object)
        ' CType passes Nothing through, so a missing parameter does nothing; any type other than
        ' TaskProjectChildViewModel throws.
        Dim lTaskProject As TaskProjectChildViewModel = CType(value, TaskProjectChildViewModel)
        If lTaskProject IsNot Nothing Then
            ' Project and task are reloaded by id from their managers rather than taken from the
            ' view model.
            MeGlob.Glob1.Process.StartInav(Projects.ProjectManager.GetProject(lTaskProject.ProjectId),
                                           TaskManager.GetTask(lTaskProject.TaskId),
                                           Nothing,
                                           User.InavStartType.TaskProject)
            MeGlob.Glob1.Process.ShowOpenPatents(lTaskProject.TaskId, lTaskProject.ProjectId)
        End If
    End Sub

    ''' <summary>
    ''' starts inav and shows the patent states for the task
    ''' </summary>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Public Sub SelectStatus(value As TaskProjectStatusViewModel)
        If value IsNot Nothing Then
            ' Uses the project and task held by the status itself, then shows the results for that
            ' status's TaskItemStat.
            MeGlob.Glob1.Process.StartInav(value.Project, value.Task, Nothing, User.InavStartType.TaskProject)
            MeGlob.Glob1.Process.ShowTaskStatResult(value.Task.Id, value.Project.Id, value.TaskItemStat)
        End If
    End Sub

    Private Sub ToggleNewTasksVisibility()
        _isNewTasksExpanded = Not _isNewTasksExpanded
        OnPropertiesChanged("NewTasksVisibility", "ExpandNewTasksVisibility", "ReduceNewTasksVisibility")
    End Sub

    Private Sub ToggleDoneTasksVisibility()
        _isDoneTasksExpanded = Not _isDoneTasksExpanded
        OnPropertiesChanged("DoneTasksVisibility", "ExpandDoneTasksVisibility", "ReduceDoneTasksVisibility")
    End Sub

#End Region

#Region "Methods"
    Public Overrides Sub Refresh()
        LoadInformation_Async()
    End Sub

    Private Sub LoadInformation_Async()
        ' The load runs on a new named thread, so the caller, such as DashBoardViewModel.Refresh,
        ' is not blocked while the overview is fetched.
        Dim lSearchAction As System.Threading.ThreadStart = Sub() LoadInformation()
        Dim lThread As System.Threading.Thread = New System.Threading.Thread(lSearchAction)
        lThread.Name = "UserDashboardElementViewModel::LoadInformation_Async"
        lThread.Start()
    End Sub

    Private Sub LoadInformation()
        Try
            ' Locking on the instance keeps two overlapping refreshes from filling the collections
            ' at the same time.
            SyncLock Me
                ' New collections are built instead of clearing the old ones; bindings pick them
                ' up through the NewTasks and DoneTasks notification at the end.
                _newTasks = New ThreadsafeObservableCollection(Of TaskProjectChildViewModel)
                _doneTasks = New ThreadsafeObservableCollection(Of TaskProjectChildViewModel)


                'get subscribed tasks
                Dim lItems As New List(Of TaskProjectChildViewModel)
                Dim lTaskProjID As List(Of TaskProjectStatus) = Tasks.Items.ItemManager.GetUserTaskItemsOverview()
                ' Sorted before grouping by the rows' own ordering, so statuses are added to each
                ' item in that order.
                lTaskProjID.Sort()

                'iterate through subscribed tasks
                'create a collection of TaskProjectChildViewModels containing subscribed tasks
                'and their status
                For Each task In lTaskProjID
                    Dim found As Boolean = False
                    ' Groups rows by task id and project id: two rows for the same task and
                    ' project become two statuses on one item. The loop does not stop at a match,
                    ' but each pair still gets only one item, because a new item is created only
                    ' when nothing matched.
                    For Each it In lItems
                        If it.TaskId = task.TaskId AndAlso it.ProjectId = task.PrjId Then
                            it.AddStatus(New TaskProjectStatusViewModel(task))
                            found = True
                        End If
                    Next

                    If Not found Then
                        Dim t As VelneZa.Tasks.Task = Tasks.TaskManager.GetTask(task.TaskId)
                        ' Rows whose task can no longer be loaded are dropped.
                        If t IsNot Nothing Then
                            Dim lNewTask As New TaskProjectChildViewModel(t, task.PrjId)
                            lNewTask.AddStatus(New TaskProjectStatusViewModel(task))
                            lItems.Add(lNewTask)
                        End If
                    End If
                Next

                'item list sorted by task name
                lItems.Sort()

                'iterate through each tasks in lItems
                'add tasks with new patents into _new tasks collection
                ' otherwise add to _done tasks collection
                For Each taskProject As TaskProjectChildViewModel In lItems
                    ' An item goes to NewTasks when its unfinished statuses count at least one
                    ' patent and to DoneTasks otherwise; both lists keep the name order from the
                    ' sort.
                    If taskProject.NewPatents > 0 Then
                        Me.NewTasks.Add(taskProject)
                    Else
                        Me.DoneTasks.Add(taskProject)
                    End If
                Next
                Me.OnPropertiesChanged("NewTasks", "DoneTasks")
            End SyncLock
        Catch ex As Exception
            ' Any failure during loading is reported only as a message box with the exception
            ' text.
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub

#End Region

End Class
