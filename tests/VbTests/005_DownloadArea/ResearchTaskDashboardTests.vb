Imports VelneZa
Imports VelneZa.Tasks.Research
Imports DownloadArea

''' <summary>
''' The research-task part of the start page (ResearchTaskDashboardControl): the commands its rows
''' bind, on rows made as its loader makes them (one ResearchTaskChildViewModel per task and
''' project). The loader itself can't run on Mono: its error path shows a WPF MessageBox.
''' </summary>
<Collection("SipServer")>
Public Class ResearchTaskDashboardTests
    Private ReadOnly _projectId As Long

    Public Sub New(ByVal server As SipServerFixture)
        Assert.True(SimpleInterface.InitServer(""))
        LogIn()
        _projectId = Projects.ProjectManager.CreateNewProject("Rails " & Guid.NewGuid().ToString(), "", Projects.EvaluationShowOption.Project,
                                                              New List(Of Projects.Group.Model), New List(Of Long)).Id
        ServerUserOptions.CreateOptions(User.Login.ActiveUser.Id)
    End Sub

    ''' <summary>Logs in and fills the managers from the login reply, as the program's start does.</summary>
    Private Shared Sub LogIn()
        Dim x As Common.Data.XML.Manager = Nothing
        Assert.True(User.Login.Login("demo", "demo", Nothing, x))
        Projects.ProjectManager.InitOnLogin(x)
        ResearchTaskManager.InitOnLogin(x)
    End Sub

    Private Function NewRow() As ResearchTaskChildViewModel
        Dim rt = ResearchTaskManager.CreateResearchTask("Prior art " & Guid.NewGuid().ToString(), _projectId, New List(Of Long) From {5, 6}, "", New List(Of Long))
        Return New ResearchTaskChildViewModel(rt.Id, _projectId)
    End Function

    <Fact>
    Public Sub ATaskArchivedOnTheDashboardMovesToTheArchiveAndIsDeletedFromThereOnTheServer()
        Dim vm As New ResearchTaskDashboardElementViewModel()
        Dim row = NewRow()
        vm.ResearchTasks.Add(row)

        vm.SetArchiveCommand.Execute(row)
        Assert.Empty(vm.ResearchTasks)
        Assert.Same(row, vm.ResearchTasksArchive.Single())
        Assert.Equal({"None", "Column"}, {vm.ResearchTasksHeaderVisibility, vm.ArchiveHeaderVisibility})
        LogIn()
        Assert.True(ResearchTaskManager.GetResearchTask(row.ResTaskId).Archive)

        vm.DeleteArchiveResearchTaskCommand.Execute(row)
        Assert.Empty(vm.ResearchTasksArchive)
        LogIn()
        Assert.Null(ResearchTaskManager.GetResearchTask(row.ResTaskId))
    End Sub

    <Fact>
    Public Sub TheDefaultTaskChosenOnTheDashboardIsStoredInTheUserOptionsAndClearedByChoosingItAgain()
        Dim vm As New ResearchTaskDashboardElementViewModel()
        Dim first = NewRow(), second = NewRow()
        vm.ResearchTasks.Add(first)
        vm.ResearchTasks.Add(second)

        vm.SetAsDefaultCommand.Execute(first)
        vm.SetAsDefaultCommand.Execute(second)
        Assert.Equal({False, True}, {first.IsDefault, second.IsDefault})
        ServerUserOptions.CreateOptions(User.Login.ActiveUser.Id)
        Assert.Equal(CInt(second.ResTaskId), ServerUserOptions.UserOptions.ValNum("defaultResearchTaskId"))

        vm.SetAsDefaultCommand.Execute(second)
        Assert.False(second.IsDefault)
        ServerUserOptions.CreateOptions(User.Login.ActiveUser.Id)
        Assert.Equal(-1, ServerUserOptions.UserOptions.ValNum("defaultResearchTaskId"))
    End Sub

    ''' <summary>A task created as CreateNewResearchTask creates it is in the overview that the loader builds its rows from.</summary>
    <Fact>
    Public Sub ATaskCreatedWithoutPatentsIsInTheOverviewWithItsStatuses()
        Dim id As Long = NewRow().ResTaskId
        Dim rows = ResearchTaskManager.GetOverview().Where(Function(s) s.ResTaskId = id)
        Assert.Equal({"5 0", "6 0"}, rows.Select(Function(s) s.StatId & " " & s.Count).OrderBy(Function(s) s))
    End Sub
End Class
