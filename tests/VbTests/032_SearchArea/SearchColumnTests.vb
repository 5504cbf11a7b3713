Imports System.Reflection
Imports System.Windows.Forms
Imports IxsaLix.Types.Search
Imports SearchArea

''' <summary>
''' The country, kind, applicant and task columns of a search, as the search window's blocks write
''' them and SearchProcessor runs them against the stand-in server (opened as SearchAreaTests opens
''' it), and the users offered for publishing a saved search. Documents of the server's data: DE
''' 100 (member 10), 200 (21), 301 (32); B1: EP 102 (member 11), US 103 (12); Montage KG: 104 (13),
''' 200 (21).
''' </summary>
<Collection("SipServer")>
Public Class SearchColumnTests
    Implements IClassFixture(Of UserAppDataFixture)

    Private Shared owner As Form
    Private ReadOnly dlg As SearchAreaDialog

    Public Sub New(ByVal fixture As SipServerFixture)
        Dim x As Common.Data.XML.Manager = Nothing
        Assert.True(VelneZa.SimpleInterface.InitServer(""))
        Assert.True(VelneZa.User.Login.Login("demo", "demo", Nothing, x))
        VelneZa.Processes.ProcessManager.InitOnLogin(x)
        VelneZa.Tasks.TaskStatusManager.InitOnLogin(x)
        VelneZa.Tasks.TaskManager.InitOnLogin(x)
        VelneZa.Tasks.Research.ResearchTaskManager.InitOnLogin(x)
        If owner Is Nothing Then
            INavOptions.ExtendedInterface.Default.InitOptionsDB()
            Call New SearchArea_Itf().Init()
            owner = New Form
        End If
        dlg = SearchAreaDialog.Default
        ' A hidden window loads the result sets on a thread of its own when shown: the test waits
        ' for that, so the loader never runs into a later test.
        Dim loads As Boolean = Not dlg.Visible
        If loads Then VelneZa.ResultSet.ResultSetList.Default.IsLoaded = False
        dlg.Show(owner, True, False)
        Dim deadline As Date = Now.AddSeconds(20)
        While loads AndAlso Not VelneZa.ResultSet.ResultSetList.Default.IsLoaded AndAlso Now < deadline
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        dlg.SearchManager.ClearSearch()
    End Sub

    Private Function AddBlock(Of T As BaseSearchBlock)(ByVal type As GlobalDeclarations.SearchBlockType) As T
        dlg.SearchManager.AddSearchBlock(type)
        Return dlg.SearchManager.TopContainer.Controls.OfType(Of T)().Last()
    End Function

    ''' <summary>A control of a block by its field name.</summary>
    Private Shared Function Field(Of T)(ByVal block As BaseSearchBlock, ByVal name As String) As T
        Return CType(block.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(block), T)
    End Function

    ''' <summary>
    ''' Presses Find; the members that the criteria of the search the window hands on find (the
    ''' window ANDs them with the network's folders, which other tests change).
    ''' </summary>
    Private Function Find() As Integer()
        Dim result As SearchResult = Nothing
        Dim handler As SearchAreaDialog.SearchAdvancedEventHandler =
            Sub(sObj, search, inResult, terms) result = New SearchProcessor().ExecuteSearch(DirectCast(search, SearchOperator).Search1)
        AddHandler dlg.SearchAdvanced, handler
        Try
            GetType(SearchAreaDialog).GetMethod("StartSearch", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dlg, {False})
        Finally
            RemoveHandler dlg.SearchAdvanced, handler
            dlg.SearchManager.ClearSearch()
        End Try
        Return SearchAreaTests.Members(result)
    End Function

    <Fact>
    Public Sub CountryBlockFindsThatCountrysPatents()
        Dim block = AddBlock(Of SBCountry)(GlobalDeclarations.SearchBlockType.CountryCode)
        block.AddCountry("DE")
        Assert.Equal({10, 21, 32}, Find())
    End Sub

    ''' <summary>A double click on the first row of the block's country list adds that row's code.</summary>
    <Fact>
    Public Sub CountryDoubleClickedInTheListIsAdded()
        Dim block = AddBlock(Of SBCountry)(GlobalDeclarations.SearchBlockType.CountryCode)
        Using frm As New FormCountryCode With {.ccCls = block}
            frm.Show()
            Dim list As DataGridView = Named(Of DataGridView)(frm, "lstCC")
            GetType(DataGridView).GetMethod("OnCellDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(list, {New DataGridViewCellEventArgs(0, 0)})
            Assert.Equal(CStr(list.Rows(0).Cells(0).Value), Named(Of Control)(block, "ctrlCC").Text)
        End Using
    End Sub

    <Fact>
    Public Sub KindBlockFindsThatKindsPatents()
        Dim block = AddBlock(Of SBKindOfDoc)(GlobalDeclarations.SearchBlockType.KindOfDoc)
        Field(Of Control)(block, "txtOrg").Text = "B1"
        Assert.Equal({11, 12}, Find())
    End Sub

    <Fact>
    Public Sub ApplicantBlockFindsThatApplicantsPatents()
        Dim block = AddBlock(Of SBApplicant)(GlobalDeclarations.SearchBlockType.Applicant)
        Field(Of Control)(block, "txtAssOrg").Text = "Montage"
        Assert.Equal({13, 21}, Find())
    End Sub

    ''' <summary>
    ''' Sunfix AG, SUNFIX AKTIENGESELLSCHAFT or Solartec Inc: documents 100-105 and 300; Miller, John
    ''' or Wang, Li: 201 and 302.
    ''' </summary>
    <Fact>
    Public Sub ApplicantAndInventorBlocksFindThePatentsOfEachNameOfAnOrText()
        Field(Of Control)(AddBlock(Of SBApplicant)(GlobalDeclarations.SearchBlockType.Applicant), "txtAssOrg").Text = "Sunfix OR Solartec"
        Assert.Equal({10, 11, 12, 13, 14, 31}, Find())
        Field(Of Control)(AddBlock(Of SBInventor)(GlobalDeclarations.SearchBlockType.Inventor), "txtInvOrg").Text = "Miller OR Wang"
        Assert.Equal({22, 33}, Find())
    End Sub

    ''' <summary>
    ''' The task block's search (SBTask's window part is WPF, which Mono lacks): the documents of a
    ''' task or research task in the chosen statuses.
    ''' </summary>
    <Fact>
    Public Sub TaskSearchFindsTheDocumentsOfATaskInTheChosenStatuses()
        Dim proc = VelneZa.Processes.ProcessManager.CreateNewProcess("Review " & Guid.NewGuid().ToString(), New List(Of Long) From {1})
        Dim task = VelneZa.Tasks.TaskManager.AddNewTask(proc.Id, "Screening")
        VelneZa.Tasks.Items.ItemManager.AddNewSimpleTaskItem(task.Id, {100, 200}, 2)
        VelneZa.Tasks.Items.ItemManager.AddNewSimpleTaskItem(task.Id, {301}, 3)
        Dim run = Function(type As SIP.Core.Search.ViewModels.Blocks.Task.TaskSearchType, id As Long, stats As Integer())
                      Dim search As New TaskSearch With {.SearchType = type, .TaskId = id}
                      search.StatLst.AddRange(stats)
                      Return SearchAreaTests.Members(New SearchProcessor().ExecuteSearch(search))
                  End Function
        Assert.Equal({10, 21}, run(SIP.Core.Search.ViewModels.Blocks.Task.TaskSearchType.ProcessTask, task.Id, {2}))
        Assert.Equal({10, 21, 32}, run(SIP.Core.Search.ViewModels.Blocks.Task.TaskSearchType.ProcessTask, task.Id, {2, 3}))

        Dim rt = VelneZa.Tasks.Research.ResearchTaskManager.CreateResearchTask("Prior art " & Guid.NewGuid().ToString(), 0, New List(Of Long) From {5, 6}, "Rails", New List(Of Long) From {1})
        VelneZa.Tasks.Research.ResearchTaskManager.AddPatent(rt.Id, 102, 5)
        VelneZa.Tasks.Research.ResearchTaskManager.AddPatent(rt.Id, 300, 6)
        Assert.Equal({11}, run(SIP.Core.Search.ViewModels.Blocks.Task.TaskSearchType.ResearchTask, rt.Id, {5}))
    End Sub

    ''' <summary>A control of a block by its name.</summary>
    Private Shared Function Named(Of T As Control)(ByVal block As Control, ByVal name As String) As T
        Return DirectCast(block.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>
    ''' The search is stored as the window stores it and opened again in the window; a message box
    ''' meanwhile (the window's "Could not open Search") is closed and fails the test.
    ''' </summary>
    Private Function Reopened(Of T As BaseSearchBlock)() As T
        Dim sObj As [Object] = dlg.SearchManager.GetSearchObject()
        dlg.SearchManager.ClearSearch()
        Dim messages As New List(Of String)
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub() SearchAreaTests.CloseMessageBox(messages)
            timer.Start()
            dlg.SearchManager.OpenSearch(sObj)
        End Using
        Assert.Empty(messages)
        Return dlg.SearchManager.TopContainer.Controls.OfType(Of T)().Single()
    End Function

    <Fact>
    Public Sub CommentBlockFilteredByNoUserOpensAgain()
        Dim block = AddBlock(Of SBDocComment)(GlobalDeclarations.SearchBlockType.DocComment)
        Named(Of Control)(block, "txtDocCmt").Text = "rail"
        Named(Of CheckBox)(block, "chkUser").Checked = True
        Assert.True(Named(Of CheckBox)(Reopened(Of SBDocComment)(), "chkUser").Checked)
    End Sub

    ''' <summary>An applicant without a name before another in the list: both come back.</summary>
    <Fact>
    Public Sub ApplicantListWithAnEmptyNameOpensAgain()
        dlg.SearchManager.AddAppInvBlock(New Dictionary(Of Integer, String) From {{101, ""}, {102, "MONTAGE"}}, True, SBApplicant.AppSearchType.norm)
        Dim rows = Field(Of DataGridView)(Reopened(Of SBApplicant)(), "appList").Rows.Cast(Of Common.Controls.SipViewRow)()
        Assert.Equal({101L, 102L}, rows.Select(Function(r) CLng(r.Key)))
    End Sub

    ''' <summary>The simple search's applicant block opens a list in which an applicant has no name.</summary>
    <Fact>
    Public Sub SimpleApplicantListWithAnEmptyNameOpens()
        Dim cond As String = SSBApplicant.CreateXml(SSBApplicant.AppSearchType.norm, "101,102", "101###102#MONTAGE##", "", 0, 0)
        Using block As New SSBApplicant
            block.InitBlock()
            block.Open(Xml.Linq.XElement.Parse(cond).DescendantsAndSelf("brk").First().ToString(), False)
            Dim rows = Field(Of DataGridView)(block, "appList").Rows.Cast(Of Common.Controls.SipViewRow)()
            Assert.Equal({101L, 102L}, rows.Select(Function(r) CLng(r.Key)).OrderBy(Function(k) k))
        End Using
    End Sub

    <Fact>
    Public Sub PatentUnitValuesAreReadAsTypedAndOpenAgain()
        ' The units' names follow the language, which the program's login loads.
        LngSelect.LocalisationDb.Load(IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "bin", "Lng.db")))
        Dim block = AddBlock(Of SBpatentunit)(GlobalDeclarations.SearchBlockType.Patentunit)
        Named(Of TextBox)(block, "txtMinimum").Text = "0.5"
        Named(Of TextBox)(block, "txtMaximum").Text = "2.5"
        Dim again = Reopened(Of SBpatentunit)()
        Assert.Equal({"0.5", "2.5"}, {Named(Of TextBox)(again, "txtMinimum").Text, Named(Of TextBox)(again, "txtMaximum").Text})
    End Sub

    <Fact>
    Public Sub ResultSetBlockKeepsItsInputRowWhenCleared()
        Dim block = AddBlock(Of SBResultSet)(GlobalDeclarations.SearchBlockType.ResultSet)
        SearchAreaTests.ClickOn(DirectCast(GetType(BaseBlock).GetProperty("btnClear", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(block), Control))
        Assert.Equal(1, Named(Of DataGridView)(block, "lstRes").Rows.Count)
    End Sub

    <Fact>
    Public Sub ClassesDraggedToAnotherClassBlockMoveThere()
        Dim source = AddBlock(Of SBIPC)(GlobalDeclarations.SearchBlockType.IPC)
        source.AddIpcItems({IPCSelect.IPCList.GetItemsById({100022})(100022)})
        Dim target = AddBlock(Of SBIPC)(GlobalDeclarations.SearchBlockType.IPC)
        ' The source list packs the drag (its PreDragDrop handler); the drop lands on the target's list.
        Dim data As Object = Nothing
        source.List_PreDragDrop(data, DragDropEffects.All, False, False, False)
        GetType(Control).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Named(Of Control)(target, "lstRes"), {New DragEventArgs(data, 0, 0, 0, DragDropEffects.All, DragDropEffects.Move)})
        Assert.Equal({0, 1}, {Named(Of DataGridView)(source, "lstRes").Rows.Count, Named(Of DataGridView)(target, "lstRes").Rows.Count})
    End Sub

    <Fact>
    Public Sub ClassDraggedOntoTheSimpleBlocksOwnListStaysListed()
        Dim block = AddBlock(Of SSBIPC)(GlobalDeclarations.SearchBlockType.SimpleIPC)
        block.InitIPCList(IPCSelect.IPCList.GetItemsById({100022}).Values.ToList())
        Dim list = Named(Of DataGridView)(block, "lstRes")
        list.Rows(0).Selected = True
        Dim data As Object = Nothing
        block.List_PreDragDrop(data, DragDropEffects.All, False, False, False)
        GetType(Control).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(list, {New DragEventArgs(data, 0, 0, 0, DragDropEffects.All, DragDropEffects.Move)})
        Assert.Equal(1, list.Rows.Count)
    End Sub

    ''' <summary>A new global search of one phrase, saved as the open/save window saves it, as the server lists it.</summary>
    Private Function SavedGlobalSearch(ByVal phrase As String, ByVal name As String) As [Object]
        dlg.SearchManager.AddSearchBlock(GlobalDeclarations.SearchBlockType.Phrase)
        dlg.SearchManager.TopContainer.Controls.OfType(Of SBPhrase)().Last().Phrase = phrase
        Dim sObj As [Object] = dlg.SearchManager.GetSearchObject()
        dlg.SearchManager.ClearSearch()
        sObj.name = name & " " & Guid.NewGuid().ToString()
        sObj.type = Location.globNEW
        sObj.isNew = True
        SearchIO.Save(sObj)
        Return SearchIO.GetSearchList(SearchIO.SearchLocation.serverNew).Values.Cast(Of [Object]).Single(Function(s) s.name = sObj.name)
    End Function

    ''' <summary>
    ''' The publishing window of a saved search, as the open/save window opens it: "Select user"
    ''' offers the network's users, and the colleague picked there is listed.
    ''' </summary>
    <Fact>
    Public Sub PublishingOffersTheNetworksUsersAndListsThePickedOne()
        Dim saved As [Object] = SavedGlobalSearch("clamp", "Published")

        Dim offered As String() = Nothing
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                Dim pick As FormUserList = Application.OpenForms.OfType(Of FormUserList)().FirstOrDefault(Function(f) f.Visible)
                If pick Is Nothing Then Return
                timer.Stop()
                Dim users As DataGridView = DirectCast(pick.Controls.Find("lstUsr", True).Single(), DataGridView)
                offered = users.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(1).Value)).ToArray()
                Dim colleague = users.Rows.Cast(Of DataGridViewRow)().FirstOrDefault(Function(r) CStr(r.Cells(1).Value) = "colleague")
                If colleague IsNot Nothing Then colleague.Cells(0).Value = True
                SearchAreaTests.ClickOn(pick, "btnOk")
            End Sub
        Using form As New FormPublishSearch
            form.Show(owner, saved.id, saved.Pms(CInt(VelneZa.User.Login.ActiveUser.Id)))
            timer.Start()
            SearchAreaTests.ClickOn(form, "btnShowUsr")
            timer.Dispose()
            ' The window puts its placeholder row back from a thread of its own after the pick.
            Dim deadline As Date = Now.AddSeconds(1)
            While Now < deadline
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            End While
            Dim listed As DataGridView = DirectCast(form.Controls.Find("lstOrgUsrLst", True).Single(), DataGridView)
            Assert.Equal({"colleague", "demo"}, offered.OrderBy(Function(n) n))
            Assert.Contains("colleague", listed.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)))
            form.Close()
        End Using
        Assert.True(SearchIO.Remove(saved))
    End Sub

    ''' <summary>A user typed into the publishing window's last row a second time is listed once.</summary>
    <Fact>
    Public Sub PublishingListsATypedUserOnce()
        Dim saved As [Object] = SavedGlobalSearch("rail", "Typed")

        Using form As New FormPublishSearch
            form.Show(owner, saved.id, saved.Pms(CInt(VelneZa.User.Login.ActiveUser.Id)))
            Dim listed As DataGridView = DirectCast(form.Controls.Find("lstOrgUsrLst", True).Single(), DataGridView)
            For i As Integer = 1 To 2
                ' The name typed into the placeholder row, then the edit ends.
                Dim cell As DataGridViewCell = listed.Rows(listed.Rows.Count - 1).Cells("colUsrNme")
                cell.Value = "colleague"
                GetType(DataGridView).GetMethod("OnCellEndEdit", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(listed, {New DataGridViewCellEventArgs(cell.ColumnIndex, cell.RowIndex)})
                ' The window puts its placeholder row back from a thread of its own.
                Dim deadline As Date = Now.AddMilliseconds(300)
                While Now < deadline
                    Application.DoEvents()
                    Threading.Thread.Sleep(10)
                End While
            Next
            Assert.Single(listed.Rows.Cast(Of DataGridViewRow)(), Function(r) CStr(r.Cells(0).Value) = "colleague")
            form.Close()
        End Using
        Assert.True(SearchIO.Remove(saved))
    End Sub
End Class
