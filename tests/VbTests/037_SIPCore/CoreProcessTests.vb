Imports System.Collections.ObjectModel
Imports VelneZa
Imports VelneZa.AdvancedEvaluation
Imports VelneZa.Tasks
Imports VelneZa.Tasks.Items
Imports VelneZa.Tasks.Research

''' <summary>
''' The jobs of 037 (search history, projects, processes and tasks, task items, research tasks,
''' advanced evaluation, additional fields) through the managers its windows call, against the
''' stand-in server (processes 114, 162, 171, 169, 31, 170, 163, 134/116).
''' </summary>
<Collection("SipServer")>
Public Class CoreProcessTests
    ''' <summary>
    ''' xUnit builds a new instance for every test, so each test starts on a fresh connection and a
    ''' fresh login, whatever the test before it left behind.
    ''' </summary>
    Public Sub New(ByVal fixture As SipServerFixture)
        Assert.True(SimpleInterface.InitServer(""))
        LogIn()
    End Sub

    ''' <summary>Logs in and fills the managers from the login reply, as the program's start does.</summary>
    Private Shared Sub LogIn()
        ' The login reply arrives in x. Every manager then fills itself from that same reply, as
        ' the program's own start does.
        Dim x As Common.Data.XML.Manager = Nothing
        Assert.True(User.Login.Login("demo", "demo", Nothing, x))
        Projects.ProjectManager.InitOnLogin(x)
        TaskStatusManager.InitOnLogin(x)
        TaskManager.InitOnLogin(x)
        Processes.ProcessManager.InitOnLogin(x)
        History.Manager.InitOnLogin(x)
        ResearchTaskManager.InitOnLogin(x)
    End Sub

    ''' <summary>
    ''' Each call creates a process under a unique name with user 1 as its admin, then adds a task
    ''' named Screening to it. Tests therefore never share a task on the common server.
    ''' </summary>
    Private Shared Function NewTask() As VelneZa.Tasks.Task
        Dim proc = Processes.ProcessManager.CreateNewProcess("Review " & Guid.NewGuid().ToString(), New List(Of Long) From {1})
        Return TaskManager.AddNewTask(proc.Id, "Screening")
    End Function

    <Fact>
    Public Sub SearchHistorySessionIsSavedReopenedAndAnEntryRenamed()
        ' Of the numbers handed to FromSearchResult, the test checks only the 4, which comes back
        ' as DocCnt.
        Dim ety = History.Manager.AddEntry("<search/>", "Solar rails", History.Entry.EntryType.Search)
        ety.FromSearchResult(0, 4, 3, 1)
        ety.Update()
        Dim name = "Rails " & Guid.NewGuid().ToString()
        Dim saved = History.Manager.SaveSessionAs(0, name)
        ' Clearing the working session makes the entry that is later found come from the reopened
        ' saved session and not from what was left in memory.
        History.Manager.ActiveSession.Clear()

        History.Manager.SetActiveSession(saved)
        Dim reopened = History.Manager.ActiveSession.Entries.Values.Single()
        Assert.Equal("Solar rails", reopened.Text)
        Assert.Equal(4, reopened.DocCnt)
        reopened.Rename("Rails only")

        ' The sessions are read straight from the server's reply instead of from the manager, so
        ' the asserts check what the server stored.
        Dim x As New Common.Data.XML.Manager(SimpleInterface.GetServerResponse(ServerObject.Type.SearchHistory, History.XML.Creator.GetSessionList()))
        Dim sessions = History.XML.Parser.ParseSession(x)
        History.XML.Parser.ParseEntries(sessions, x)
        ' After the rename the working session shows the new text while the named saved session
        ' keeps the old one.
        Assert.Equal("Rails only", sessions.Values.Single(Function(s) s.IsTemp).Entries.Values.Single().Text)
        Assert.Equal("Solar rails", sessions.Values.Single(Function(s) s.Name = name).Entries.Values.Single().Text)
    End Sub

    ''' <summary>
    ''' A search opened from the server (id 2) with a new sub-search, as a run writes it into the
    ''' history (005's search manager) and the history reads it back: the same tree.
    ''' </summary>
    <Fact>
    Public Sub OpenedSearchWithANewSubSearchComesBackFromTheHistoryXml()
        ' An opened search (id 2) holds a plain condition and, under key 2, a sub-search marked as
        ' new. One component writes it to XML and the history's decoder reads it back.
        Dim sObj As New IxsaLix.Types.Search.Object With {.id = 2, .name = "Pumps"}
        sObj.fields.Add(1, New IxsaLix.Types.Search.Field With {.op = "and", .pos = 1, .xmlCond = "<cnd><txt>pump</txt></cnd>"})
        sObj.fields.Add(2, New IxsaLix.Types.Search.Field With {.op = "or", .pos = 2, .isSubSearch = True,
                        .subSearchObj = New IxsaLix.Types.Search.Object With {.name = "Valves", .isNew = True}})
        Dim back = SIP.Core.History.SearchEntryEncoder.SearchObjectFromXml(GlobalSearch.GlobalSearch_Itf.SearchObjectToXml(sObj))
        Assert.NotNull(back)
        Assert.Equal("Pumps", back.name)
        ' The fields collection hands back its items untyped, so the item is cast before its
        ' sub-search is read.
        Assert.Equal("Valves", CType(back.fields(2), IxsaLix.Types.Search.Field).subSearchObj.name)
    End Sub

    <Fact>
    Public Sub ProjectIsCreatedWithAGroupAndAFolderPermissionAndListed()
        Dim grp As New Projects.Group.Model(-1, "Reviewers", Projects.Group.GroupType.Regular)
        grp.Users.Add(2)
        ' The group's write permission names the same segment that is then given to the project as
        ' its only segment.
        grp.SegmentPmsList.Add(New SegmentPermission(100000011, -1, SegmentPermissionType.Write))
        Dim name = "Solar " & Guid.NewGuid().ToString()
        Dim created = Projects.ProjectManager.CreateNewProject(name, "Rails and hooks", Projects.EvaluationShowOption.Project,
                                                             New List(Of Projects.Group.Model) From {grp}, New List(Of Long) From {100000011})

        ' Logging in again reloads the managers from a new login reply, so the listed project
        ' shows what the server stored and not the client's copy.
        LogIn()
        Dim listed = Projects.ProjectManager.GetProjectList()(created.Id)
        Assert.Equal(name, listed.Name)
        ' The L suffix makes the expected array hold Longs, matching the type of the list it is
        ' compared with.
        Assert.Equal({100000011L}, listed.SegmentList)
        Dim g = listed.Groups.Single()
        Assert.Equal("Reviewers", g.Name)
        Assert.Equal({2L}, g.Users)
        Assert.Equal(SegmentPermissionType.Write, g.SegmentPmsList.Single().Pms)
    End Sub

    <Fact>
    Public Sub ProcessWithATaskIsCreatedAndListed()
        Dim task = NewTask()

        ' The process list is read after a new login, so the admin ids and the task come from the
        ' server.
        LogIn()
        Dim listed = Processes.ProcessManager.GetProcesses()(task.ProcessId)
        Assert.Equal({1L}, listed.AdminUserIds)
        Assert.Equal("Screening", listed.Tasks(task.Id).Name)
    End Sub

    ''' <summary>
    ''' A task edit or delete that the server refuses (here a connection without a login) changes
    ''' nothing on the client.
    ''' </summary>
    <Fact>
    Public Sub RefusedTaskEditAndDeleteLeaveTheTaskAsItWas()
        Dim task = NewTask()
        ' A new connection made without a login makes the server refuse the edit and the delete
        ' that follow.
        Assert.True(SimpleInterface.InitServer(""))
        Assert.False(task.Edit("Renamed", TaskActionType.Read, "", False, 0, New Dictionary(Of Long, List(Of Long)), New Dictionary(Of Long, List(Of Long)),
                               TaskStatusOption.AnyUser, False, 0, New Dictionary(Of Long, Boolean), New List(Of Long), 0, New List(Of Long)))
        Assert.Equal("Screening", task.Name)
        TaskManager.DeleteTask(task.Id)
        ' After the refused delete the manager still holds the very same task object.
        Assert.Same(task, TaskManager.GetTask(task.Id))
        ' Logs in again so that the connection is usable for the rest of the run.
        LogIn()
    End Sub

    <Fact>
    Public Sub TaskItemStatusIsSetForTwoDocumentsAndTheUserItemsOfAProjectCounted()
        Dim task = NewTask()
        ' Documents 100 and 101 both get status 2, then only 101 is changed to 3, so reading them
        ' back gives 2 and 3.
        ItemManager.AddNewSimpleTaskItem(task.Id, {100, 101}, 2)
        ItemManager.ModifySimpleTaskItem(task.Id, {101}, 3)
        Assert.Equal({2L, 3L}, {100, 101}.Select(Function(d) ItemManager.GetTaskItemResult(d).Single(Function(r) r.TaskId = task.Id).StatId))
        ' As long as the task has no project, the user's overview holds no row for it.
        Assert.DoesNotContain(ItemManager.GetUserTaskItemsOverview(), Function(s) s.TaskId = task.Id)

        Dim prjId = Projects.ProjectManager.CreateNewProject("Rails " & Guid.NewGuid().ToString(), "", Projects.EvaluationShowOption.Project,
                                                             New List(Of Projects.Group.Model), New List(Of Long)).Id
        ' The task becomes an evaluation task whose new project prjId maps to user 1.
        task.Edit(task.Name, TaskActionType.Evaluate, "", False, 0, New Dictionary(Of Long, List(Of Long)) From {{prjId, New List(Of Long) From {1}}},
                  New Dictionary(Of Long, List(Of Long)), TaskStatusOption.AnyUser, False, 0, New Dictionary(Of Long, Boolean), New List(Of Long) From {2, 3}, 0, New List(Of Long))
        ' Both documents are set to status 3 in the project, so the overview holds a single row
        ' for the task: project prjId, status 3, count 2.
        ItemManager.SetUserTaskItemStat(task.Id, 100, prjId, 3, "")
        ItemManager.SetUserTaskItemStat(task.Id, 101, prjId, 3, "")
        Dim count = ItemManager.GetUserTaskItemsOverview().Single(Function(s) s.TaskId = task.Id)
        Assert.Equal({prjId, 3L, 2L}, {count.PrjId, count.StatId, count.Count})
    End Sub

    <Fact>
    Public Sub ResearchTaskIsCreatedAndAPatentAddedAndRemoved()
        ' The statuses 5 and 6 passed at creation come back as the research task's Status.
        Dim rt = ResearchTaskManager.CreateResearchTask("Prior art " & Guid.NewGuid().ToString(), 0, New List(Of Long) From {5, 6}, "Rails", New List(Of Long) From {1})
        Assert.Equal({5L, 6L}, rt.Status)
        ResearchTaskManager.AddPatent(rt.Id, 100, 5)
        Assert.Equal(1, ResearchTaskManager.GetOverview().Single(Function(s) s.ResTaskId = rt.Id AndAlso s.StatId = 5).Count)

        ' Once patent 100 is removed, the overview keeps the row for status 5, but its count drops
        ' from 1 to 0.
        ResearchTaskManager.RemovePatent(rt.Id, 100)
        Assert.Equal(0, ResearchTaskManager.GetOverview().Single(Function(s) s.ResTaskId = rt.Id AndAlso s.StatId = 5).Count)
    End Sub

    <Fact>
    Public Sub EvaluationFormIsCreatedAndItsValuesSavedAndReadBack()
        ' The form has one category with one text box, so the Single calls on the evaluation read
        ' back that very field.
        Dim form = Server.CreateNewEvaluation("Rating " & Guid.NewGuid().ToString())
        form.CreateNewCategory("Technique").CreateNewField(FieldTypes.TextBox, "Summary", False)
        Dim task = NewTask()
        ' Passing form.Id while switching to AdvanceEvaluate links the task to the new form.
        task.Edit(task.Name, TaskActionType.AdvanceEvaluate, "", False, 0, New Dictionary(Of Long, List(Of Long)), New Dictionary(Of Long, List(Of Long)),
                  TaskStatusOption.AnyUser, False, 0, New Dictionary(Of Long, Boolean), New List(Of Long), form.Id, New List(Of Long))

        ' The evaluation is fetched for this task and document 100, the same document its values
        ' are then saved for.
        Dim eval = Server.GetEvaluation(0, task.Id, 100)
        DirectCast(eval.Categories.Values.Single().Fields.Values.Single(), Models.FieldTextBox).Value = "Good rail"
        Assert.True(eval.SaveValues(100, 0, task.Id, False))

        ' A second fetch reads the value back from the server. The one save leaves exactly one
        ' history entry.
        Dim reread = Server.GetEvaluation(0, task.Id, 100)
        Assert.Equal("Good rail", DirectCast(reread.Categories.Values.Single().Fields.Values.Single(), Models.FieldTextBox).Value)
        Assert.Single(reread.HistoryEntries)
    End Sub

    <Fact>
    Public Sub EvaluationFieldDeletedInTheEditorLeavesItsCategory()
        Dim form = Server.CreateNewEvaluation("Rating " & Guid.NewGuid().ToString())
        Dim cat = form.CreateNewCategory("Technique")
        Dim a = cat.CreateNewField(FieldTypes.TextBox, "Summary", False)
        Dim b = cat.CreateNewField(FieldTypes.TextBox, "Notes", False)
        ' The field whose id differs from the category's is deleted; the other one stays.
        Dim gone = If(a.Id = cat.Id, b, a)
        ' The form is opened in creation mode, the mode in which its fields can be deleted.
        Dim vm = New SIP.Core.AdvancedEvaluation.EvaluationViewModel(form, SIP.Core.AdvancedEvaluation.BaseFieldViewModel.Mode.Creation).Categories.Single()
        ResultListTests.AnswerYes(Sub() vm.Fields.Single(Function(f) f.Model Is gone).DeleteCommand.Execute(Nothing))

        ' Only the kept field's id remains among the category's field keys.
        Assert.Equal({If(gone Is a, b, a).Id}, cat.Fields.Keys)
    End Sub

    ''' <summary>
    ''' Receives the view model's change notices and ignores them, since the test checks the saved
    ''' values instead.
    ''' </summary>
    Private Class Parent
        Implements SIP.Core.AdditionalFields.IFieldValueChanged
        Public Sub ValueChanged(ByVal fldId As Long, ByVal value As String) Implements SIP.Core.AdditionalFields.IFieldValueChanged.ValueChanged
        End Sub
    End Class

    <Fact>
    Public Sub AdditionalFieldIsAddedAndAValueSet()
        ' AddNewField hands back the new field's id, which the view model takes as an Integer.
        Dim fldId = New InAdditionalField().AddNewField(1, "Priority " & Guid.NewGuid().ToString())
        Dim vm As New SIP.Core.AdditionalFields.ValueViewModel(CInt(fldId), "Priority", New Parent())
        vm.FieldValue = "high; urgent"
        Dim saved As AdditionalFieldDataList = Nothing
        ' The value is saved for document 100, the same document whose field data is read back
        ' below.
        Assert.True(SIP.Core.AdditionalFields.Save.SaveChangedFields(100, 10, New ObservableCollection(Of SIP.Core.AdditionalFields.ValueViewModel) From {vm}, saved))

        Assert.Equal("high; urgent", InAdditionalField.GetFieldData({100L}, False, Nothing).Single(Function(v) v.FldId = fldId).Value)
        ' The distinct values split the saved text at "; " and give high and urgent.
        Assert.Equal({"high", "urgent"}, InAdditionalField.GetFldDistinctVal()(fldId))
    End Sub
End Class
