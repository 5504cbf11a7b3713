Imports System.Threading
Imports System.Windows.Forms
Imports VelneZa
Imports VelneZa.Tasks
Imports VelneZa.Tasks.Items
Imports DownloadArea

''' <summary>
''' The "my tasks" part of the start page (UserDashboardControl): its loader, started by Refresh as
''' DashBoardViewModel starts it, against the stand-in server.
''' </summary>
<Collection("SipServer")>
Public Class UserDashboardTests
    ''' <summary>
    ''' Each test gets a new instance, so this logs in and initialises the managers before every
    ''' test. Login must come first because it fills x, which the InitOnLogin calls then read.
    ''' </summary>
    Public Sub New(ByVal server As SipServerFixture)
        Assert.True(SimpleInterface.InitServer(""))
        Dim x As Common.Data.XML.Manager = Nothing
        Assert.True(User.Login.Login("demo", "demo", Nothing, x))
        Projects.ProjectManager.InitOnLogin(x)
        TaskStatusManager.InitOnLogin(x)
        TaskManager.InitOnLogin(x)
        Processes.ProcessManager.InitOnLogin(x)
    End Sub

    ''' <summary>
    ''' The GUID makes each project name unique, so repeated runs against the shared server never
    ''' reuse a name. Only the new project's Id is kept.
    ''' </summary>
    Private Shared Function NewProject() As Long
        Return Projects.ProjectManager.CreateNewProject("Rails " & Guid.NewGuid().ToString(), "", Projects.EvaluationShowOption.Project,
                                                        New List(Of Projects.Group.Model), New List(Of Long)).Id
    End Function

    <Fact>
    Public Sub UserTaskItemsOfTwoProjectsShowAsANewAndADoneTaskBesideASimpleTaskItem()
        Dim proc = Processes.ProcessManager.CreateNewProcess("Review " & Guid.NewGuid().ToString(), New List(Of Long) From {1})
        Dim task = TaskManager.AddNewTask(proc.Id, "Screening " & Guid.NewGuid().ToString())
        Dim open = NewProject(), done = NewProject()
        ' The task's dictionary maps both projects to the list {1}, so one task shows up once per
        ' project.
        task.Edit(task.Name, TaskActionType.Evaluate, "", False, 0, New Dictionary(Of Long, List(Of Long)) From {{open, New List(Of Long) From {1}}, {done, New List(Of Long) From {1}}},
                  New Dictionary(Of Long, List(Of Long)), TaskStatusOption.AnyUser, False, 0, New Dictionary(Of Long, Boolean), New List(Of Long) From {1, 2}, 0, New List(Of Long))
        ItemManager.AddNewSimpleTaskItem(task.Id, {102}, 1)
        ' Per the assertions, the open project's items get stats 1 and 2. The done project gets
        ' only stat 2. The dashboard should then list open under NewTasks with one new item, and
        ' done under DoneTasks.
        ItemManager.SetUserTaskItemStat(task.Id, 100, open, 1, "")
        ItemManager.SetUserTaskItemStat(task.Id, 101, open, 2, "")
        ItemManager.SetUserTaskItemStat(task.Id, 100, done, 2, "")

        Dim vm As New UserDashboardElementViewModel()
        Using loaded As New ManualResetEventSlim()
            ' The change notification for DoneTasks counts as the end of loading, so NewTasks is
            ' read only after that.
            AddHandler vm.PropertyChanged, Sub(s, e) If e.PropertyName = "DoneTasks" Then loaded.Set()
            vm.Refresh()
            ' On timeout, a message box still open would keep the loader's thread alive. It is
            ' closed before the test fails.
            If Not loaded.Wait(30000) Then
                ' The loader shows its error in a message box on its thread: close it so the thread ends.
                Dim box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                box?.Invoke(Sub() box.Close())
                Assert.Fail(If(box Is Nothing, "The loader did not finish", "The loader showed a message box"))
            End If
        End Using
        ' Single also fails if the task appears more than once for the open project.
        Dim row = vm.NewTasks.Single(Function(t) t.TaskId = task.Id)
        Assert.Equal({open, 1L}, {row.ProjectId, row.NewPatents})
        Assert.Equal(2, row.Status.Count)
        Assert.Equal(done, vm.DoneTasks.Single(Function(t) t.TaskId = task.Id).ProjectId)
    End Sub
End Class
