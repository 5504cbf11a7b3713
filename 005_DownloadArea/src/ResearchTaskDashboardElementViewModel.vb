' Dashboard tile for research tasks, split into an active list and an archive list, each sorted
' and collapsible, with commands to open, delete, archive, mark as default and create tasks.
' Refresh spawns a thread that rebuilds both collections from the server's status overview. It
' groups status rows by task id into one child view model per task and flags the one whose id
' matches the user's stored default. Commands then edit the two collections in place and raise
' changes for the header strings, which turn grid headers on only while a list has rows. The
' archive pane shows only while the main section is also expanded.
Imports System.Threading
Imports System.Windows
Imports VelneZa
Imports VelneZa.Projects
Imports VelneZa.Tasks
Imports VelneZa.Tasks.Research
Imports WPFCommon
Imports SIP.Core
Public Class ResearchTaskDashboardElementViewModel
    Inherits BaseDashboardElementViewModel

#Region "private Properties"
    ''' <summary>
    ''' Both collections are replaced by each load; the commands in between add and remove items in
    ''' place.
    ''' </summary>
    Private _researchTasks As New ThreadsafeObservableCollection(Of ResearchTaskChildViewModel)
    Private _researchTasksArchive As New ThreadsafeObservableCollection(Of ResearchTaskChildViewModel)
    ''' <summary>
    ''' The main section starts expanded and the archive starts collapsed.
    ''' </summary>
    Private _isResearchTasksExpanded As Boolean = True
    Private _isArchiveExpanded As Boolean = False
#End Region 'private Properties

#Region "Public Properties"

    Public ReadOnly Property ResearchTasks As ThreadsafeObservableCollection(Of ResearchTaskChildViewModel)
        Get
            Return _researchTasks
        End Get
    End Property

    Public ReadOnly Property ResearchTasksArchive As ThreadsafeObservableCollection(Of ResearchTaskChildViewModel)
        Get
            Return _researchTasksArchive
        End Get
    End Property


#Region "Visiability"
    Public ReadOnly Property ResearchTasksVisibility As Visibility
        Get
            If _isResearchTasksExpanded Then
                Return Visibility.Visible
            Else
                Return Visibility.Collapsed
            End If
        End Get
    End Property
    Public ReadOnly Property ExpandResearchTasksVisibility As Visibility
        Get
            If _isResearchTasksExpanded Then
                Return Visibility.Collapsed
            Else
                Return Visibility.Visible
            End If
        End Get
    End Property
    Public ReadOnly Property ReduceResearchTasksVisibility As Visibility
        Get
            If _isResearchTasksExpanded Then
                Return Visibility.Visible
            Else
                Return Visibility.Collapsed
            End If
        End Get
    End Property

    ''' <summary>
    ''' Needs both flags true to show. Collapsing the main section hides the archive without
    ''' touching its own flag, so expanding again restores the archive's previous state.
    ''' </summary>
    Public ReadOnly Property ArchiveVisibility As Visibility
        Get
            If Not _isResearchTasksExpanded Then
                Return Visibility.Collapsed
            ElseIf _isArchiveExpanded Then
                Return Visibility.Visible
            End If
            Return Visibility.Collapsed
        End Get
    End Property
    Public ReadOnly Property ExpandArchiveVisibility As Visibility
        Get
            If _isArchiveExpanded Then
                Return Visibility.Collapsed
            Else
                Return Visibility.Visible
            End If
        End Get
    End Property
    Public ReadOnly Property ReduceArchiveVisibility As Visibility
        Get
            If _isArchiveExpanded Then
                Return Visibility.Visible
            Else
                Return Visibility.Collapsed
            End If
        End Get
    End Property

    ''' <summary>
    ''' Computed from the live count, so every add or remove must be followed by a change for this
    ''' name, as the commands below do.
    ''' </summary>
    Public ReadOnly Property ResearchTasksHeaderVisibility As String
        Get
            Return GetGridControlHeadersVisibility(_researchTasks.Count > 0)
        End Get
    End Property

    Public ReadOnly Property ArchiveHeaderVisibility As String
        Get
            Return GetGridControlHeadersVisibility(_researchTasksArchive.Count > 0)
        End Get
    End Property

    ''' <summary>
    ''' Maps row presence to a header mode string: any rows give "Column", an empty list gives
    ''' "None".
    ''' </summary>
    Private Function GetGridControlHeadersVisibility(bShowHeader As Boolean) As String
        If bShowHeader Then
            Return "Column"
        Else
            Return "None"
        End If
    End Function

#End Region 'Visiability

#End Region 'Public Properties

#Region "Public Delegates"
    Public Sub New()
    End Sub
#End Region 'Public Delegates

#Region "Public Commands"
    Public Property TogglResearchTasksVisibilityCommand As New RelayCommand(Sub() ToggleResearchTasksVisibility())
    Public Property ToggleArchiveVisibilityCommand As New RelayCommand(Sub() ToggleArchiveVisibility())
    Public Property CreateNewResearchTaskCommand As New RelayCommand(Sub() CreateNewResearchTask())

    ''' <summary>
    ''' These commands receive the clicked row's view model as an Object and cast it; ShowPatents
    ''' receives a status row instead of a task.
    ''' </summary>
    Public Property EnterWithResearchTaskCommand As New RelayCommand2(AddressOf EnterWithResearchTask)
    Public Property ShowPatentsCommand As New RelayCommand2(AddressOf ShowPatents)
    Public Property DeleteResearchTaskCommand As New RelayCommand2(AddressOf DeleteResearchTask)
    Public Property DeleteArchiveResearchTaskCommand As New RelayCommand2(AddressOf DeleteArchiveResearchTask)
    Public Property SetAsDefaultCommand As New RelayCommand2(AddressOf SetAsDefault)
    Public Property SetArchiveCommand As New RelayCommand2(AddressOf SetArchive)
#End Region 'Public Commands

#Region "Public Methods"
    Public Overrides Sub Refresh()
        LoadInformation_Async()
    End Sub

#End Region 'Public Methods

#Region "private Methods"
    Private Sub LoadInformation_Async()

        ' Each refresh runs on its own thread, and the lock in LoadInformation stops overlapping
        ' loads from interleaving.
        Dim t As New Thread(Sub() LoadInformation())
        t.Name = "ResearchTaskDashboardElementViewModel::LoadInformation_Async"
        t.Start()
    End Sub

    Private Sub LoadInformation()
        Try
            SyncLock Me
                ' Read once per load and compared against each new task id to decide which child
                ' is flagged as default.
                Dim defaultResearchTaskId As Long = ServerUserOptions.UserOptions.ValNum("defaultResearchTaskId")
                _researchTasks = New ThreadsafeObservableCollection(Of ResearchTaskChildViewModel)
                _researchTasksArchive = New ThreadsafeObservableCollection(Of ResearchTaskChildViewModel)

                Dim researchTaskList = New List(Of ResearchTaskChildViewModel)
                Dim researchTaskArchiveList = New List(Of ResearchTaskChildViewModel)

                ' Holds one entry per status row, so a task with several statuses appears several
                ' times and is merged by ResTaskId below. For example, rows for tasks 7, 7 and 9
                ' yield two children: task 7 with two statuses and task 9 with one.
                Dim overview As List(Of Research.ResearchTaskStatus) = ResearchTaskManager.GetOverview()

                For Each status As Research.ResearchTaskStatus In overview
                    Dim finished As Boolean = False
                    ' Both lists are scanned because an earlier row may already have placed the
                    ' task in the archive. The finished flag prevents a duplicate child from being
                    ' created.
                    For Each task In researchTaskList
                        If task.ResTaskId = status.ResTaskId Then
                            task.Status.Add(New ResearchTaskStatusViewModel(status))
                            finished = True
                        End If
                    Next

                    For Each task In researchTaskArchiveList
                        If task.ResTaskId = status.ResTaskId Then
                            task.Status.Add(New ResearchTaskStatusViewModel(status))
                            finished = True
                        End If
                    Next

                    If Not finished Then
                        Dim reschTaskCh = New ResearchTaskChildViewModel(status.ResTaskId, status.ProjectId)
                        If reschTaskCh.ResTaskId = defaultResearchTaskId Then
                            reschTaskCh.SetIsDefault(True)
                        End If

                        reschTaskCh.Status.Add(New ResearchTaskStatusViewModel(status))

                        ' Placement between active and archive is decided once, from the child
                        ' built on the first row seen for that task.
                        If reschTaskCh.Archive Then
                            researchTaskArchiveList.Add(reschTaskCh)
                        Else
                            researchTaskList.Add(reschTaskCh)
                        End If
                    End If
                Next

                ' Tasks are ordered by their own comparison and each task's statuses by SortStatus
                ' before being added, so rows come out ordered at both levels.
                researchTaskList.Sort()
                researchTaskArchiveList.Sort()
                For Each reschTaskCh In researchTaskList
                    reschTaskCh.SortStatus()
                    _researchTasks.Add(reschTaskCh)
                Next
                For Each researchTaskArchiveCh In researchTaskArchiveList
                    researchTaskArchiveCh.SortStatus()
                    _researchTasksArchive.Add(researchTaskArchiveCh)
                Next

                ' One notification covers both replaced collections and the two header strings
                ' derived from their counts.
                OnPropertiesChanged("ResearchTasks", "ResearchTasksArchive", "ResearchTasksHeaderVisibility", "ArchiveHeaderVisibility")
            End SyncLock
        Catch ex As Exception
            ' The error is reported and shown. Collections already replaced stay in whatever state
            ' the loop reached.
            Common.Diagnostics.ErrorReporting.ReportError(ex, "Loadinfo")
            MessageBox.Show("Error: " & ex.Message, "", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    Private Sub ToggleResearchTasksVisibility()
        _isResearchTasksExpanded = Not _isResearchTasksExpanded
        ' ArchiveVisibility is included because it also depends on the main flag.
        OnPropertiesChanged("ResearchTasksVisibility", "ExpandResearchTasksVisibility", "ReduceResearchTasksVisibility", "ArchiveVisibility")
    End Sub

    Private Sub ToggleArchiveVisibility()
        _isArchiveExpanded = Not _isArchiveExpanded
        OnPropertiesChanged("ArchiveVisibility", "ExpandArchiveVisibility", "ReduceArchiveVisibility")
    End Sub

    Private Sub EnterWithResearchTask(task As Object)
        Dim rTaskChildModel As ResearchTaskChildViewModel = DirectCast(task, ResearchTaskChildViewModel)
        ' Project and task are reloaded by id before starting in research-task mode.
        Dim project As Model = ProjectManager.GetProject(rTaskChildModel.ProjectId)
        Dim researchTask As Research.ResearchTask = ResearchTaskManager.GetResearchTask(rTaskChildModel.ResTaskId)

        MeGlob.Glob1.Process.StartInav(project, researchTask, Nothing, VelneZa.User.InavStartType.ResearchTask)

        Dim memId As Long = ResearchTaskManager.GetActualMemId(rTaskChildModel.ResTaskId)
        Dim searchResult As SearchArea.SearchResult = SearchArea.SearchResult.Parse(ResearchTaskManager.EnterWithResearchTask(rTaskChildModel.ResTaskId))
        MeGlob.Glob1.Search.ReadSearchResult(searchResult, True, False, True)
        ' Selecting and scrolling happen after ReadSearchResult, so the overview already holds the
        ' rows loaded for this task when memId is looked up.
        MeGlob.Glob1.FormOverView.SelectRowByKey(memId)
        MeGlob.Glob1.FormOverView.ScrollToRowByKey(memId)
    End Sub

    Private Sub ShowPatents(taskStatus As Object)
        Dim resTStatusVM As ResearchTaskStatusViewModel = DirectCast(taskStatus, ResearchTaskStatusViewModel)
        ' The status row carries its own Project, Task and TaskItemStat, which pick the result set
        ' to display.
        MeGlob.Glob1.Process.StartInav(resTStatusVM.Project, resTStatusVM.Task, Nothing, VelneZa.User.InavStartType.ResearchTask)
        MeGlob.Glob1.Process.ShowTaskStatResult(resTStatusVM.Task.Id, resTStatusVM.Project.Id, resTStatusVM.TaskItemStat)
    End Sub

    Private Sub DeleteResearchTask(task As Object)
        Dim researchTask As ResearchTaskChildViewModel = DirectCast(task, ResearchTaskChildViewModel)
        ' The task is deleted on the server first, then removed locally. No reload follows, so
        ' only the header string is notified.
        ResearchTaskManager.DeleteResearchTask(researchTask.ResTaskId)
        ResearchTasks.Remove(researchTask)
        OnPropertiesChanged("ResearchTasksHeaderVisibility")
    End Sub

    Private Sub DeleteArchiveResearchTask(task As Object)
        Dim researchTask As ResearchTaskChildViewModel = DirectCast(task, ResearchTaskChildViewModel)
        ResearchTaskManager.DeleteResearchTask(researchTask.ResTaskId)
        ResearchTasksArchive.Remove(researchTask)
        OnPropertiesChanged("ArchiveHeaderVisibility")
    End Sub

    Private Sub SetArchive(task As Object)
        Dim researchTask As ResearchTaskChildViewModel = DirectCast(task, ResearchTaskChildViewModel)
        ' The Boolean result picks the direction. True moves the row into the archive and opens
        ' the archive pane if it is closed; False moves it back to the active list. Moved rows are
        ' appended at the end, not sorted, until the next refresh.
        If ResearchTaskManager.SetArchive(researchTask.ResTaskId) Then
            ResearchTasks.Remove(researchTask)
            ResearchTasksArchive.Add(researchTask)
            If Not _isArchiveExpanded Then
                ToggleArchiveVisibility()
            End If
        Else
            ResearchTasksArchive.Remove(researchTask)
            ResearchTasks.Add(researchTask)
        End If
        OnPropertiesChanged("ResearchTasksHeaderVisibility", "ArchiveHeaderVisibility")
    End Sub

    Private Sub SetAsDefault(task As Object)
        Dim researchTaskCh As ResearchTaskChildViewModel = DirectCast(task, ResearchTaskChildViewModel)
        ' Captured before every flag is cleared, so clicking the current default again unsets it.
        ' If it was not default, only this task ends up flagged and its id is stored; if it was,
        ' no task is flagged and -1 is stored.
        Dim numIsDefault As Boolean = researchTaskCh.IsDefault
        For Each resCh In ResearchTasks
            resCh.SetIsDefault(False)
        Next
        For Each resCh In ResearchTasksArchive
            resCh.SetIsDefault(False)
        Next
        If numIsDefault = False Then
            researchTaskCh.SetIsDefault(True)
        End If
        If researchTaskCh.IsDefault Then
            Const propNames As String = "defaultResearchTaskId"
            Dim serverOptions As ServerUserOptions = ServerUserOptions.UserOptions
            ' Narrowed with CInt and stored under the same key that LoadInformation reads on the
            ' next load.
            serverOptions.ValNum(propNames) = CInt(researchTaskCh.ResTaskId)
            serverOptions.Upload()
        Else
            Const propNames As String = "defaultResearchTaskId"
            Dim serverOptions As ServerUserOptions = ServerUserOptions.UserOptions
            serverOptions.ValNum(propNames) = -1
            serverOptions.Upload()
        End If
        OnPropertiesChanged("ResearchTasksHeaderVisibility")

    End Sub

    Private Sub CreateNewResearchTask()
        Dim wind As New SIP.Core.Tasks.CreateResearchTaskWindow
        Dim res As Boolean? = wind.ShowDialog()
        ' A Nullable Boolean in an If treats Nothing as False, so a cancelled or closed dialog
        ' skips creation.
        If res Then

            Dim vm As SIP.Core.Tasks.CreateResearchTaskViewModel = DirectCast((wind.DataContext), SIP.Core.Tasks.CreateResearchTaskViewModel)

            Dim rTask As Research.ResearchTask = ResearchTaskManager.CreateResearchTask(vm.Name, vm.SelectedOrganisationUnit.Id, vm.SelectedTaskStatusIds, vm.Comment, vm.SelectedStatusIds)

            If rTask IsNot Nothing Then
                ' Added at once so the new row appears immediately, although the Refresh below
                ' replaces the collection anyway.
                ResearchTasks.Add(New ResearchTaskChildViewModel(rTask.Id, vm.SelectedOrganisationUnit.Id))
            End If
        End If
        OnPropertiesChanged("ResearchTasksHeaderVisibility", "ResearchTasks")
        ' Runs even when the dialog was cancelled, reloading both lists on a background thread.
        Refresh()
    End Sub
#End Region 'private Methods

End Class
