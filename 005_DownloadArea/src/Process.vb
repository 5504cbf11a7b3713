''' <summary>
''' Shows and reuses one task-assignment window, records status changes for patent members under the
''' active task, and refreshes the window's selection afterwards. The window and its view model are
''' created lazily and replaced when their native window is gone. SetPatentTaskStat can do the work
''' on a background thread; it stores the calling thread's synchronization context so that the
''' selection refresh runs back on that thread. StartInav sets the global start mode, process, task
''' and project, and must run before status changes, because those read the active task and project.
''' </summary>
Public Class Process

    Public Sub New()

    End Sub

    ''' <summary>
    ''' A SIP.Core.Tasks.WindowTaskAssign. Typed Object so that this class, and with it MeGlob.Glob1, also loads
    ''' where WPF is missing (Mono); only ShowTaskAssign needs WPF.
    ''' </summary>
    Private _taskAssignWindow As Object

    Private _taskAssignWindowViewModel As SIP.Core.Tasks.TaskAssignWindowViewModel

    Private _uiContext As System.Threading.SynchronizationContext

    Public Sub ShowTaskAssign()

        ' A new window and view model are made on first use, or when the existing window has no
        ' native handle.
        If _taskAssignWindow Is Nothing Then

            _taskAssignWindow = New SIP.Core.Tasks.WindowTaskAssign()

            _taskAssignWindowViewModel = New SIP.Core.Tasks.TaskAssignWindowViewModel()
            ' Because the field is typed Object, DataContext, IsVisible, Focus and Show are
            ' resolved at run time.
            _taskAssignWindow.DataContext = _taskAssignWindowViewModel

        Else

            Dim hwndSource As New System.Windows.Interop.WindowInteropHelper(_taskAssignWindow)

            If (hwndSource.Handle = IntPtr.Zero) Then

                _taskAssignWindow = New SIP.Core.Tasks.WindowTaskAssign()

                _taskAssignWindowViewModel = New SIP.Core.Tasks.TaskAssignWindowViewModel()
                _taskAssignWindow.DataContext = _taskAssignWindowViewModel

            End If

        End If

        ' Lets keyboard input reach this WPF window while it runs modelessly beside the Windows
        ' Forms UI. It is applied on every call, including when the window is reused.
        System.Windows.Forms.Integration.ElementHost.EnableModelessKeyboardInterop(_taskAssignWindow)

        If _taskAssignWindow.IsVisible Then
            _taskAssignWindow.Focus()
        Else
            _taskAssignWindow.Show()
        End If

    End Sub

    Public ReadOnly Property IsTaskAssignVisible As Boolean
        Get
            ' Returns False before the window has ever been created.
            If _taskAssignWindow Is Nothing Then
                Return False
            Else
                Return _taskAssignWindow.IsVisible
            End If
        End Get
    End Property

    Public Sub UpdateSelPatent()
        SetSelPatents(MeGlob.Glob1.FormOverView.GetSelDocIds())
    End Sub
    ''' <summary>
    ''' set PatentMember Task Stat
    ''' </summary>
    Public Sub SetSelPatents(docIds() As Integer)
        ' A hidden window gets no selection update; it only picks up the selection on a later call
        ' made while it is visible.
        If IsTaskAssignVisible Then
            Me._taskAssignWindowViewModel.SetSelDocIds(docIds)
        End If
    End Sub

    Public Sub SetPatentTaskStat(ByVal m As SearchArea.PatentMember, ByVal statId As Long, ByVal statCmt As String, bAsync As Boolean)

        If bAsync Then
            ' Stored in a field, so the latest async call decides which context the worker uses. A
            ' synchronous call leaves the field unchanged.
            _uiContext = System.Threading.SynchronizationContext.Current
            Dim assignPatentThread As New System.Threading.Thread(Sub() TH_AssignPatent(m, statId, statCmt))
            assignPatentThread.Name = "TaskAssign::SetPatentTaskStat"
            assignPatentThread.Start()
        Else
            TH_AssignPatent(m, statId, statCmt)
        End If
    End Sub

    Private Sub TH_AssignPatent(ByVal m As SearchArea.PatentMember, ByVal statId As Long, ByVal statCmt As String)

        ' Requires an active task. An ordinary task records the status directly; a research task
        ' toggles the patent instead. Any other task type changes nothing but still refreshes the
        ' selection.
        If (VelneZa.Tasks.TaskManager.ActiveTask.Type = VelneZa.Tasks.BaseTask.TaskType.Task) Then
            SetUserTaskItemStat(CLng(m.DocId), statId, statCmt)
        ElseIf (VelneZa.Tasks.TaskManager.ActiveTask.Type = VelneZa.Tasks.BaseTask.TaskType.ResearchTask) Then
            If Not m.TaskItem Is Nothing Then
                ' Choosing the status the patent already has removes the patent from the research
                ' task; any other status adds it with that status.
                If (m.TaskItem.Stat.ID = statId) Then
                    VelneZa.Tasks.Research.ResearchTaskManager.RemovePatent(VelneZa.Tasks.TaskManager.ActiveTask.Id, m.DocId)
                Else
                    VelneZa.Tasks.Research.ResearchTaskManager.AddPatent(VelneZa.Tasks.TaskManager.ActiveTask.Id, m.DocId, statId)
                End If
            Else
                VelneZa.Tasks.Research.ResearchTaskManager.AddPatent(VelneZa.Tasks.TaskManager.ActiveTask.Id, m.DocId, statId)
            End If
        End If
        Dim uiContext = _uiContext
        If uiContext IsNot Nothing AndAlso System.Threading.SynchronizationContext.Current IsNot uiContext Then
            ' Send blocks the worker until the UI thread has run the refresh.
            uiContext.Send(Sub(state) UpdateSelPatent(), Nothing)
        Else
            UpdateSelPatent()
        End If

    End Sub

    Private Function SetUserTaskItemStat(ByVal docId As Long, ByVal statId As Long, ByVal statCmt As String) As Boolean
        Dim retResult = VelneZa.Tasks.Items.ItemManager.SetUserTaskItemStat(VelneZa.Tasks.TaskManager.ActiveTask.Id _
                        , docId _
                        , VelneZa.Projects.ProjectManager.ActiveProject.Id _
                        , statId _
                        , statCmt)

        ' A failed update is reported by message box; on the async path this runs on the worker
        ' thread.
        If retResult.success = False Then
            MsgBox(retResult.msg)
        End If

        Return retResult.success

    End Function

    Public Sub ShowTaskStatResult(ByVal taskId As Long, prjId As Long, ByVal stat As VelneZa.Tasks.TaskStat)
        Try
            Dim result As SearchArea.SearchResult = SearchArea.SearchResult.Parse(VelneZa.Tasks.Items.ItemManager.GetTaskStatResult(taskId, prjId, stat))
            MeGlob.Glob1.Search.ReadSearchResult(result, True, False, True)
        Catch ex As Exception
            MeGlob.Glob1.FormOverView.ShowErrorMessage("Error: " + ex.Message)
        End Try
    End Sub

    Public Sub ShowOpenPatents(ByVal taskId As Long, prjId As Long)
        Try
            Dim result As SearchArea.SearchResult = SearchArea.SearchResult.Parse(VelneZa.Tasks.Items.ItemManager.GetOpenPatents(taskId, prjId))
            MeGlob.Glob1.Search.ReadSearchResult(result, True, False, True)
        Catch ex As Exception
            MeGlob.Glob1.FormOverView.ShowErrorMessage("Error: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' make global settings 
    ''' Login.StartMode
    ''' ProcessManager.ActiveProcess
    ''' TaskManager.ActiveTask
    ''' ProjectManager.ActiveProject
    ''' </summary>
    Public Sub StartInav(prj As VelneZa.Projects.Model, task As VelneZa.Tasks.BaseTask, proc As VelneZa.Processes.Model, _
                              inStartMode As VelneZa.User.InavStartType)
        VelneZa.User.Login.StartMode = inStartMode

        VelneZa.Processes.ProcessManager.ActiveProcess = proc
        VelneZa.Tasks.TaskManager.ActiveTask = task
        VelneZa.Projects.ProjectManager.SetActiveProject(prj)

        ' When no process was given, an ordinary task supplies it through its ProcessId. A
        ' research task leaves the process Nothing.
        If VelneZa.Processes.ProcessManager.ActiveProcess Is Nothing AndAlso _
            VelneZa.Tasks.TaskManager.ActiveTask IsNot Nothing Then
            If VelneZa.Tasks.TaskManager.ActiveTask.Type = VelneZa.Tasks.BaseTask.TaskType.Task Then
                VelneZa.Processes.ProcessManager.ActiveProcess = VelneZa.Processes.ProcessManager.GetProcesses(DirectCast(VelneZa.Tasks.TaskManager.ActiveTask, VelneZa.Tasks.Task).ProcessId)
            Else
                VelneZa.Processes.ProcessManager.ActiveProcess = Nothing
            End If
        End If

        MeGlob.Glob1.PubSgtPool.Refresh()

        ' Show current Task & Process in FormOverView Title 
        MeGlob.Glob1.FormOverView.UpdateTitle()
        MeGlob.Glob1.FormOverView.InitTaskStatColumns()
        ' The member status column is shown only when starting in research-task mode.
        MeGlob.Glob1.FormOverView.SetMemStatColVisible(VelneZa.User.Login.StartMode = VelneZa.User.InavStartType.ResearchTask)
        MeGlob.Glob1.FormOverView.UpdateTaskStat()
        MeGlob.Glob1.FormOverView.UpdateDocCmt()

        ' The family table is refreshed only while the patent view is visible; the bottom controls
        ' are always refreshed.
        If MeGlob.Glob1.PatentView.Visible Then
            MeGlob.Glob1.PatentView.UpdateFamilyTable(True)
        End If
        MeGlob.Glob1.PatentView.UpdateBottomControls()

        ' refresh SearchHistory dropdown
        SearchHistory.Instance.Update()
        MeGlob.Glob1.FormOverView.HideStartPage()
    End Sub

End Class
