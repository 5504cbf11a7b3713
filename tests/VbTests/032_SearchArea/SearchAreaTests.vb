Imports System.Reflection
Imports System.Windows.Forms
Imports IxsaLix.Types.Search
Imports SearchArea

''' <summary>
''' The search window against the stand-in server, joined as the program joins it: SearchArea_Itf
''' is initialised after the login, the blocks are filled, Find raises SearchAdvanced, and the
''' handler runs the search tree through SearchProcessor (as 005's SearchManager does). The demo
''' user has no search service, so the window ANDs every search with a search in the network's
''' folders; the tests run the criteria's part of that tree, over all patents of the server's
''' data (other tests change the folders).
''' </summary>
<Collection("SipServer")>
Public Class SearchAreaTests
    Implements IClassFixture(Of UserAppDataFixture), IDisposable

    Private Shared itf As SearchArea_Itf
    Private Shared owner As Form
    Private ReadOnly dlg As SearchAreaDialog

    Public Sub New(ByVal fixture As SipServerFixture)
        Assert.True(VelneZa.SimpleInterface.InitServer(""))
        Assert.True(VelneZa.User.Login.Login("demo", "demo", Nothing, Nothing))
        If itf Is Nothing Then
            INavOptions.ExtendedInterface.Default.InitOptionsDB()
            itf = New SearchArea_Itf
            itf.Init()
            owner = New Form
        End If
        dlg = Open()
        itf.SelectAdvSearch()
        ' Showing the window again reopens the search last run; each test starts empty.
        dlg.SearchManager.ClearSearch()
    End Sub

    ''' <summary>
    ''' Opens the window as 005's SearchManager.ShowSearchDialog does: a window the main window
    ''' already owns is shown again with no owner passed, else a new one owned by it. A hidden
    ''' window loads the result sets (ResultSetList.Default) on a thread of its own when shown; the
    ''' test waits for that server call, so it never runs into a later test.
    ''' </summary>
    Private Shared Function Open() As SearchAreaDialog
        Dim parent As Form = Nothing
        If Not owner.OwnedForms.Any(Function(f) f.Name = "SearchAreaDialog") Then
            SearchAreaDialog.ResetFormMain()
            parent = owner
        End If
        Dim window As SearchAreaDialog = SearchAreaDialog.Default
        Dim loads As Boolean = Not window.Visible
        If loads Then VelneZa.ResultSet.ResultSetList.Default.IsLoaded = False
        window.CreateHandle()
        window.SearchObject = Nothing
        window.Show(parent, False, False)
        Dim deadline As Date = Now.AddSeconds(20)
        While loads AndAlso Not VelneZa.ResultSet.ResultSetList.Default.IsLoaded AndAlso Now < deadline
            Pump(10)
        End While
        Return window
    End Function

    Private Shared Sub Pump(ByVal ms As Integer)
        Dim until As Date = Now.AddMilliseconds(ms)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While Now < until
    End Sub

    ''' <summary>
    ''' Presses Find; the criteria of the search the window hands on, run by SearchProcessor, or
    ''' Nothing when the window hands on no search.
    ''' </summary>
    Private Function Find() As SearchResult
        Dim result As SearchResult = Nothing
        Dim handler As SearchAreaDialog.SearchAdvancedEventHandler =
            Sub(sObj, search, inResult, terms)
                Dim inFolders As SearchOperator = DirectCast(search, SearchOperator)
                Assert.IsType(Of SearchInNetworkSearch)(inFolders.Search2)
                result = New SearchProcessor().ExecuteSearch(inFolders.Search1)
            End Sub
        AddHandler dlg.SearchAdvanced, handler
        Try
            GetType(SearchAreaDialog).GetMethod("StartSearch", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dlg, {False})
        Finally
            RemoveHandler dlg.SearchAdvanced, handler
            dlg.SearchManager.ClearSearch()
        End Try
        Return result
    End Function

    Private Function AddPhrase(ByVal text As String) As SBPhrase
        dlg.SearchManager.AddSearchBlock(GlobalDeclarations.SearchBlockType.Phrase)
        Dim block As SBPhrase = dlg.SearchManager.TopContainer.Controls.OfType(Of SBPhrase)().Last()
        block.Phrase = text
        Return block
    End Function

    ''' <summary>A control of the window (the designer's fields are Friend).</summary>
    Private Function Member(ByVal name As String) As Object
        Return GetType(SearchAreaDialog).GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg)
    End Function

    Friend Shared Function Members(ByVal result As SearchResult) As Integer()
        Return result.MemberList.Keys.OrderBy(Function(m) m).ToArray()
    End Function

    <Fact>
    Public Sub TextSearchReturnsTheMatchingPatents()
        AddPhrase("rail OR hook OR rack OR clamp")
        Dim result As SearchResult = Find()
        Assert.Equal({10, 11, 12, 13, 21, 22, 31}, Members(result))
        Assert.Equal(7, result.MaxCount)
        Assert.Equal("Mounting rail for solar modules", result.MemberList(10).Title)
        Assert.Equal(4, result.PatentList.Count)
    End Sub

    <Fact>
    Public Sub ApplicantSearchFromTheFacadeReturnsThatApplicantsPatents()
        ' MONTAGE is the normalised name of Montage KG (documents 104 and 200).
        itf.AddAppSearch(New Dictionary(Of Integer, String) From {{102, "MONTAGE"}}, SBApplicant.AppSearchType.norm)
        Assert.Equal({13, 21}, Members(Find()))
    End Sub

    <Fact>
    Public Sub ClassAndDateBlocksNarrowASearch()
        ' Y02E holds members 10, 11, 22, 31 and 33; of the hits 10, 11 and 31 are published after 2000.
        Dim y02e As IPCSelect.IPCItem = IPCSelect.IPCList.GetItemsById({100022})(100022)
        AddPhrase("rail OR hook OR rack OR clamp")
        itf.AddIPCSearch({y02e})
        Assert.Equal({10, 11, 22, 31}, Members(Find()))

        ' A stored search with a date field (the bracket the period block writes) is opened.
        Dim period As String = SBPeriod.CreateXml("pubdat", cSearchConverter.xmlSearch.compareType.xsGreaterThan, New Date(2000, 1, 1), Nothing, 0)
        Dim saved As New [Object] With {.version = Format.Version30}
        saved.fields.Add(1, New Field With {.pos = 1, .op = "and", .xmlCond = Xml.Linq.XElement.Parse(period).Descendants("brk").First().ToString()})
        dlg.SearchManager.OpenSearch(saved)
        AddPhrase("rail OR hook OR rack OR clamp")
        itf.AddIPCSearch({y02e})
        Assert.Equal({10, 11, 31}, Members(Find()))
    End Sub

    <Fact>
    Public Sub NumberSearchFindsTheKnownNumbersOnly()
        Dim patNos As List(Of PatentNumberParser.TypePatNo) = Nothing
        Dim handler As SearchAreaDialog.SearchPatNoEventHandler = Sub(lst, opt) patNos = lst
        AddHandler dlg.SearchPatNo, handler
        DirectCast(Member("tabCtrlSearch"), TabControl).SelectedTab = DirectCast(Member("tabPatNoSearch"), TabPage)
        DirectCast(Member("txtPatNo"), Control).Text = "EP 1120001 B1" & vbLf & "US6500001" & vbLf & "DE99999999"
        GetType(SearchAreaDialog).GetMethod("StartSearch", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dlg, {False})
        RemoveHandler dlg.SearchPatNo, handler
        Assert.Equal({"EP1120001B1", "US6500001", "DE99999999"}, patNos.Select(Function(p) p.cc & p.docNo & p.kd))

        ' The host's request (005 ConditionMaker) for the plain number list.
        Dim x As New Common.Data.XML.Manager
        x.AddTable("patSearchinfo")
        x.AddNew()
        x.ValNum("searchOptions") = 0
        x.AddTable("patlist")
        For Each p In patNos
            x.AddNew()
            x.Value("cc") = p.cc
            x.Value("dn") = p.docNo
            x.Value("kd") = p.kd
        Next
        Dim reply As String = ""
        Assert.True(VelneZa.SimpleInterface.ExecuteProcess(VelneZa.ServerObject.Type.ExecSearchPatNmbrLst, x.Source, reply))
        Dim result As SearchResult = SearchResult.Parse(reply)
        Assert.Equal({11, 12}, Members(result))
        Assert.Equal("B1", result.MemberList(11).KD)
    End Sub

    <Fact>
    Public Sub PhraseQueryIsExplained()
        Dim plan As String = Nothing
        Dim block As SBPhrase = AddPhrase("solar AND (rail OR clamp)")
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                Dim shown As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Modal)
                If shown IsNot Nothing Then
                    plan = shown.Controls.OfType(Of TextBox).Single().Text
                    shown.Close()
                End If
            End Sub
        timer.Start()
        GetType(SBPhrase).GetMethod("ExplainPlan", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(block, Nothing)
        timer.Stop()
        dlg.SearchManager.ClearSearch()
        Assert.Equal({"1 = solar", "2 = rail", "3 = clamp", "4 = 2 or 3", "5 = 1 and 4"},
                     plan.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries))
    End Sub

    <Fact>
    Public Sub SavedSearchIsStoredOpenedAndDeleted()
        AddPhrase("clamp")
        Dim sObj As [Object] = dlg.SearchManager.GetSearchObject()
        dlg.SearchManager.ClearSearch()
        sObj.name = "Clamp search"
        sObj.type = Location.globNEW
        sObj.isNew = True
        itf.SaveSearch(sObj)

        Dim listed As [Object] = SearchIO.GetSearchList(SearchIO.SearchLocation.serverNew).Values.Cast(Of [Object]).Single(Function(s) s.name = "Clamp search")
        itf.SetSObjValid(listed)
        dlg.SearchManager.OpenSearch(listed)
        Assert.Equal("clamp", dlg.SearchManager.TopContainer.Controls.OfType(Of SBPhrase)().Single().Phrase)
        Assert.Equal({31}, Members(Find()))

        Assert.True(SearchIO.Remove(listed))
        Assert.DoesNotContain(SearchIO.GetSearchList(SearchIO.SearchLocation.serverNew).Values.Cast(Of [Object]), Function(s) s.name = "Clamp search")
    End Sub

    <Fact>
    Public Sub AnEmptyQueryIsRefused()
        AddPhrase("")
        Assert.Null(Find())
    End Sub

    ''' <summary>A missing operator after a short quoted phrase is refused, and the gap is marked.</summary>
    <Fact>
    Public Sub AMissingOperatorAfterAShortPhraseIsRefused()
        Dim block As SBPhrase = AddPhrase("rail and ""ab"" clamp")
        Assert.Null(Find())
        Assert.Equal(13, DirectCast(GetType(SBPhrase).GetField("_ctrlPhrase", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(block), TextBoxBase).SelectionStart)
    End Sub

    ' ---- The search window's other windows, opened through its buttons as a user does ----

    ''' <summary>The windows a test opened; they hide when done and are disposed after it.</summary>
    Private ReadOnly windows As New List(Of Form)

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A list selects its first row 300 ms after being filled, on a thread: that runs first.
        Pump(400)
        For Each window As Form In windows
            window.Dispose()
        Next
    End Sub

    ''' <summary>A control of a window by its name.</summary>
    Private Shared Function Ctl(Of T As Control)(ByVal window As Control, ByVal name As String) As T
        Return DirectCast(window.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>Raises a control's Click as a mouse click on it does.</summary>
    Friend Shared Sub ClickOn(ByVal c As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
    End Sub

    Friend Shared Sub ClickOn(ByVal window As Control, ByVal name As String)
        ClickOn(Ctl(Of Control)(window, name))
    End Sub

    ''' <summary>
    ''' Runs action; the first visible window of type T (that fits which) that shows meanwhile, a
    ''' modal one in its own message loop too, is answered once. Any other message box is closed
    ''' and fails the test, so a job that breaks fails rather than waits.
    ''' </summary>
    Private Sub Answering(Of T As Form)(ByVal answer As Action(Of T), ByVal action As Action, Optional ByVal which As Func(Of T, Boolean) = Nothing)
        Dim answered As Boolean = False
        Dim messages As New List(Of String)
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick,
                Sub()
                    Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible AndAlso (which Is Nothing OrElse which(x)))
                    If Not answered AndAlso f IsNot Nothing Then
                        answered = True
                        windows.Add(f)
                        answer(f)
                    ElseIf f Is Nothing Then
                        CloseMessageBox(messages)
                    End If
                End Sub
            timer.Start()
            action()
        End Using
        ' Mono gives the windows back that a modal window disabled only when it closes; the
        ' program's modal windows hide when done (which gives them back on Windows).
        For Each f As Form In Application.OpenForms
            f.Enabled = True
        Next
        Assert.Empty(messages)
        Assert.True(answered)
    End Sub

    ''' <summary>Closes a message box that shows, noting its title.</summary>
    Friend Shared Sub CloseMessageBox(ByVal messages As List(Of String))
        Dim box As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Visible AndAlso x.GetType().Name = "MessageBoxForm")
        If box IsNot Nothing Then
            messages.Add(box.Text)
            box.DialogResult = DialogResult.Cancel
        End If
    End Sub

    ''' <summary>Picks an entry of one of the window's drop-down buttons, as a click on it does.</summary>
    Private Sub Pick(ByVal button As String, ByVal key As String)
        Dim b As Common.Controls.SipDropDownButton = DirectCast(Member(button), Common.Controls.SipDropDownButton)
        b.SelectItem(b.Items(key))
    End Sub

    ''' <summary>Save as (Global): the search under name, through the open/save window.</summary>
    Private Sub SaveAs(ByVal name As String)
        Answering(Of FormOpenSaveSearch)(
            Sub(f)
                Ctl(Of TextBox)(f, "txtName").Text = name
                ClickOn(f, "btnOk")
            End Sub, Sub() Pick("btnSaveAs", "3"))
    End Sub

    ''' <summary>The server's saved search of that name.</summary>
    Private Shared Function Saved(ByVal name As String) As [Object]
        Return SearchIO.GetSearchList(SearchIO.SearchLocation.serverNew).Values.Cast(Of [Object]).SingleOrDefault(Function(s) s.name = name)
    End Function

    ''' <summary>The window that action shows, once it has listed the saved searches.</summary>
    Private Function Shown(Of T As Form)(ByVal action As Action) As T
        action()
        ' The windows select their first row 300 ms after filling the list, on a thread.
        Pump(400)
        Dim window As T = Application.OpenForms.OfType(Of T).Single(Function(f) f.Visible)
        windows.Add(window)
        Return window
    End Function

    ''' <summary>Selects the row of the search name in a list of saved searches.</summary>
    Private Shared Sub SelectRow(ByVal window As Form, ByVal name As String)
        Dim list As DataGridView = Ctl(Of DataGridView)(window, "ctrlSearchList")
        list.ClearSelection()
        list.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("colNme").Value) = name).Selected = True
    End Sub

    <Fact>
    Public Sub WindowOpensAgainAfterCloseAndAfterFind()
        dlg.Close()
        Pump(100)
        Assert.False(dlg.Visible)
        Assert.True(Open().Visible)

        AddPhrase("clamp")
        Assert.Equal({31}, Members(Find()))
        Assert.False(dlg.Visible)
        Assert.Same(dlg, Open())
        Assert.True(dlg.Visible)
    End Sub

    <Fact>
    Public Sub SearchSavedAsGlobalIsListedAndOpened()
        AddPhrase("clamp")
        SaveAs("Clamps")
        Dim id As Long = Saved("Clamps").id
        ' The name is used already: the window asks, and Yes saves over that search.
        Answering(Of Form)(Sub(f) f.DialogResult = DialogResult.Yes, Sub() SaveAs("Clamps"), Function(f) f.Text = "Name already exists")
        Assert.Equal(id, Saved("Clamps").id)

        dlg.SearchManager.ClearSearch()
        Dim window As FormOpenSaveSearch = Shown(Of FormOpenSaveSearch)(Sub() Pick("btnOpenSearch", "3"))
        SelectRow(window, "Clamps")
        ClickOn(window, "btnOk")
        Assert.False(window.Visible)
        Assert.Equal("clamp", dlg.SearchManager.TopContainer.Controls.OfType(Of SBPhrase)().Single().Phrase)
        Assert.True(SearchIO.Remove(Saved("Clamps")))
    End Sub

    <Fact>
    Public Sub SavedSearchIsInsertedAsASubSearch()
        AddPhrase("clamp")
        SaveAs("Clamp part")
        dlg.SearchManager.ClearSearch()

        AddPhrase("rail OR clamp")
        Dim window As FormOpenSaveSearch = Shown(Of FormOpenSaveSearch)(Sub() ClickOn(DirectCast(Member("btnAddSavedSearch"), Control)))
        SelectRow(window, "Clamp part")
        ClickOn(window, "btnOk")
        Dim part As ContFinal = dlg.SearchManager.TopContainer.Controls.OfType(Of ContFinal)().Single()
        Assert.Equal("clamp", part.Controls.OfType(Of SBPhrase)().Single().Phrase)
        Assert.Equal({31}, Members(Find()))
        Assert.True(SearchIO.Remove(Saved("Clamp part")))
    End Sub

    <Fact>
    Public Sub SavingAPartUnderATakenNameIsCancelledByNo()
        AddPhrase("rail")
        SaveAs("Rail part")
        dlg.SearchManager.ClearSearch()
        AddPhrase("clamp")
        SaveAs("Clamp part to rename")
        dlg.SearchManager.ClearSearch()

        AddPhrase("rail OR clamp")
        Dim window As FormOpenSaveSearch = Shown(Of FormOpenSaveSearch)(Sub() ClickOn(DirectCast(Member("btnAddSavedSearch"), Control)))
        SelectRow(window, "Clamp part to rename")
        ClickOn(window, "btnOk")
        ' The part's own save button, under the name of the other search: No leaves both as they are.
        Dim part As ContFinal = dlg.SearchManager.TopContainer.Controls.OfType(Of ContFinal)().Single()
        part.Title = "Rail part"
        Dim save As Control = DirectCast(GetType(BaseSearchContainer).GetField("btnSave", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(part), Control)
        Answering(Of Common.Forms.DialogBox)(Sub(d) ClickOn(d.Buttons.No), Sub() ClickOn(save))
        Assert.NotNull(Saved("Clamp part to rename"))
        Assert.True(SearchIO.Remove(Saved("Rail part")))
        Assert.True(SearchIO.Remove(Saved("Clamp part to rename")))
    End Sub

    <Fact>
    Public Sub SavedSearchIsRenamedInTheOpenWindow()
        AddPhrase("clamp")
        SaveAs("Clamps to rename")
        Dim window As FormOpenSaveSearch = Shown(Of FormOpenSaveSearch)(Sub() Pick("btnOpenSearch", "3"))
        SelectRow(window, "Clamps to rename")
        Answering(Of Form)(
            Sub(f)
                f.Controls.OfType(Of TextBox).Single().Text = "Renamed clamps"
                f.DialogResult = DialogResult.OK
            End Sub, Sub() ClickOn(window, "btnRename"), Function(f) f.Modal AndAlso f.Controls.OfType(Of TextBox).Any())
        Assert.NotNull(Saved("Renamed clamps"))

        ClickOn(window, "btnCancel")
        Assert.True(SearchIO.Remove(Saved("Renamed clamps")))
    End Sub

    ''' <summary>The research overview as 005's SearchManager.OpenResearchOverview opens it.</summary>
    Private Shared Sub ShowOverview(ByVal overview As FormResearchOverview)
        overview.Init(FormResearchOverview.EShowType.open, Location.global, FormResearchOverview.EContextType.eDownloadArea)
        overview.Show()
        Pump(400)
    End Sub

    <Fact>
    Public Sub PublishedSearchListsTheColleague()
        ' The program's start fills the network's users from the login reply.
        Dim login As Common.Data.XML.Manager = Nothing
        Assert.True(VelneZa.User.Login.Login("demo", "demo", Nothing, login))
        VelneZa.NetworkGroups.Manager.InitOnLogin(login)
        AddPhrase("clamp")
        SaveAs("Shared clamps")
        dlg.SearchManager.ClearSearch()

        ' The research overview's Publish; Select user offers the network's users.
        Dim overview As New FormResearchOverview
        windows.Add(overview)
        ShowOverview(overview)
        SelectRow(overview, "Shared clamps")
        Answering(Of FormPublishResearch)(
            Sub(p)
                Answering(Of FormUserList)(
                    Sub(u)
                        Ctl(Of DataGridView)(u, "lstUsr").Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(1).Value) = "colleague").Cells(0).Value = True
                        ClickOn(u, "btnOk")
                    End Sub, Sub() ClickOn(p, "btnShowUsr"))
                Ctl(Of DataGridView)(p, "lstOrgUsrLst").Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(0).Value) = "colleague").Cells("colPms").Value = "read"
                ClickOn(p, "btnOk")
            End Sub, Sub() ClickOn(overview, "btnPublish"))
        overview.Close()

        ' The open window's Publish lists him with that right.
        Dim window As FormOpenSaveSearch = Shown(Of FormOpenSaveSearch)(Sub() Pick("btnOpenSearch", "3"))
        SelectRow(window, "Shared clamps")
        ClickOn(window, "btnPublish")
        Dim publish As FormPublishSearch = Application.OpenForms.OfType(Of FormPublishSearch).Single(Function(f) f.Visible)
        windows.Add(publish)
        Dim row As DataGridViewRow = Ctl(Of DataGridView)(publish, "lstOrgUsrLst").Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(0).Value) = "colleague")
        Assert.Equal("read", CStr(row.Cells("colPms").Value))
        publish.Close()
        ClickOn(window, "btnCancel")
        Assert.True(SearchIO.Remove(Saved("Shared clamps")))
    End Sub

    <Fact>
    Public Sub ShowOnStartStoresTheTab()
        Dim before As Long = INavOptions.SimpleInterface.Default.OptionNum("showOnStartSearchType")
        DirectCast(Member("tabCtrlSearch"), TabControl).SelectedTab = DirectCast(Member("tabPatNoSearch"), TabPage)
        ClickOn(DirectCast(Member("btnChkStd"), Control))
        Assert.Equal(3L, INavOptions.SimpleInterface.Default.OptionNum("showOnStartSearchType"))
        itf.SelectAdvSearch()
        ClickOn(DirectCast(Member("btnChkStd"), Control))
        Assert.Equal(1L, INavOptions.SimpleInterface.Default.OptionNum("showOnStartSearchType"))
        INavOptions.SimpleInterface.Default.OptionNum("showOnStartSearchType") = before
    End Sub

    <Fact>
    Public Sub DroppingABlockMinimisesAllBlocks()
        AddPhrase("clamp")
        Dim data As New DataObject
        data.SetData("search_phrase", "rail")
        ' Dropped on the strip below the blocks, which hands the drop to the top container.
        Dim strip As Control = DirectCast(Member("Panel3"), Control)
        Dim drag As New DragEventArgs(data, 0, 0, strip.PointToScreen(New Drawing.Point(0, 0)).Y, DragDropEffects.Move, DragDropEffects.Move)
        For Each raise As String In {"OnDragEnter", "OnDragDrop"}
            GetType(Control).GetMethod(raise, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(strip, {drag})
        Next
        Dim phrases As SBPhrase() = dlg.SearchManager.TopContainer.Controls.OfType(Of SBPhrase)().ToArray()
        Assert.Equal(2, phrases.Length)
        Assert.All(phrases, Sub(p) Assert.Equal("closed", GetType(BaseBlock).GetField("blockState", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(p).ToString()))
    End Sub

    <Fact>
    Public Sub ResearchOverviewListsExecutesAndOpensSavedSearches()
        AddPhrase("clamp")
        SaveAs("Clamp research")
        dlg.SearchManager.ClearSearch()

        ' As 005's SearchManager.OpenResearchOverview opens it.
        Dim overview As New FormResearchOverview
        windows.Add(overview)
        Dim picked As New List(Of FormResearchOverview.SearchSelectType)
        Dim result As SearchResult = Nothing
        AddHandler overview.OpenOrExecuteSelectedSearch,
            Sub(sObj, t)
                picked.Add(t)
                ' 005's RunStdSearch: the search's criteria from a container of their own.
                Dim cnt As New ContFinal
                Assert.True(cnt.OpenFromSearchObj(sObj, False, False))
                result = New SearchProcessor().ExecuteSearch(cnt.GetSearch())
            End Sub
        ShowOverview(overview)
        SelectRow(overview, "Clamp research")
        ClickOn(overview, "btnExecute")
        Assert.Equal({31}, Members(result))
        Assert.False(overview.Visible)

        ShowOverview(overview)
        SelectRow(overview, "Clamp research")
        ClickOn(overview, "btnOk")
        Assert.Equal({FormResearchOverview.SearchSelectType.Execute, FormResearchOverview.SearchSelectType.Open}, picked.ToArray())

        ShowOverview(overview)
        SelectRow(overview, "Clamp research")
        Answering(Of Form)(
            Sub(f)
                f.Controls.OfType(Of TextBox).Single().Text = "Renamed research"
                f.DialogResult = DialogResult.OK
            End Sub, Sub() ClickOn(overview, "btnRename"), Function(f) f.Modal AndAlso f.Controls.OfType(Of TextBox).Any())
        Assert.Equal("Renamed research", CStr(Ctl(Of DataGridView)(overview, "ctrlSearchList").SelectedRows(0).Cells("colNme").Value))
        overview.Close()
        Assert.True(SearchIO.Remove(Saved("Renamed research")))
    End Sub

    <Fact>
    Public Sub ResultSetOverviewFromTheDownloadAreaListsTheResultSets()
        Dim key As Integer
        VelneZa.ResultSet.ResulSet.Instance.Init()
        Assert.True(VelneZa.ResultSet.ResulSet.Instance.AddNew("Rails overview", 1, 4, key, False, VelneZa.User.Login.ActiveUser))

        ' As 005's main window opens it (GlobalDeclarations1.CreateNewResultSetForm).
        Dim overview As New FormResultSetOverview
        windows.Add(overview)
        overview.SetGlobSearchParameters(0, 0)
        overview.Open_FromDownloadArea(owner)
        Dim list As DataGridView = Ctl(Of DataGridView)(overview, "orgResLst")
        Dim deadline As Date = Now.AddSeconds(20)
        While list.Rows.Count = 0 AndAlso Now < deadline
            Pump(10)
        End While
        Assert.Contains(list.Rows.Cast(Of DataGridViewRow), Function(r) CStr(r.Cells(0).Value) = "Rails overview")

        list.ClearSelection()
        list.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(0).Value) = "Rails overview").Selected = True
        Answering(Of Form)(Sub(f) f.DialogResult = DialogResult.Yes, Sub() ClickOn(overview, "btnRemove"), Function(f) f.Modal)
        Assert.DoesNotContain(list.Rows.Cast(Of DataGridViewRow), Function(r) CStr(r.Cells(0).Value) = "Rails overview")
        overview.Close()
    End Sub
    <Fact>
    Public Sub ResultListPickedThroughTheWindowsButtonIsTakenForAppending()
        Dim key As Integer
        VelneZa.ResultSet.ResulSet.Instance.Init()
        Assert.True(VelneZa.ResultSet.ResulSet.Instance.AddNew("Rails append", 1, 4, key, False, VelneZa.User.Login.ActiveUser))

        ' The "..." beside "append to": the overview that SearchArea_Itf made, shown modal for a pick.
        Answering(Of FormResultSetOverview)(
            Sub(f)
                Dim list As DataGridView = Ctl(Of DataGridView)(f, "orgResLst")
                list.ClearSelection()
                list.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(0).Value) = "Rails append").Selected = True
                ClickOn(f, "btnOpen")
            End Sub, Sub() ClickOn(dlg, "btnShowResSetAppend"), Function(f) Ctl(Of DataGridView)(f, "orgResLst").Rows.Count > 0)
        Assert.Equal(key.ToString(), DirectCast(Member("btnAppendResSet"), Common.Controls.SipDropDownButton).SelectedKey)
        Answering(Of Form)(Sub(f) f.DialogResult = DialogResult.Yes, Sub() VelneZa.ResultSet.ResulSet.Instance.Remove(key), Function(f) f.Modal)
    End Sub
End Class
