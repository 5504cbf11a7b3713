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
    Implements IClassFixture(Of UserAppDataFixture)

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
        dlg = SearchAreaDialog.Default
        ' A hidden window loads the result sets (ResultSetList.Default) on a thread of its own
        ' when shown; the test waits for that server call, so it never runs into a later test.
        Dim loads As Boolean = Not dlg.Visible
        If loads Then VelneZa.ResultSet.ResultSetList.Default.IsLoaded = False
        dlg.Show(owner, True, False)
        Dim deadline As Date = Now.AddSeconds(20)
        While loads AndAlso Not VelneZa.ResultSet.ResultSetList.Default.IsLoaded AndAlso Now < deadline
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        itf.SelectAdvSearch()
        ' Showing the window again reopens the search last run; each test starts empty.
        dlg.SearchManager.ClearSearch()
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

    Private Shared Function Members(ByVal result As SearchResult) As Integer()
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
End Class
