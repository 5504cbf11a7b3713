Imports System.Reflection
Imports System.Windows.Forms
Imports DownloadArea

''' <summary>
''' Jobs of the main window that run without WPF, against the stand-in server: the patent-number
''' dialog and number search, comparing result sets, the CSV download, set-to-top and the password
''' change.
''' Patents of the server's data: DE 10001234 A1 (member 10), EP 1120001 A1/B1 (member 11),
''' US 6500001 B1 (member 12).
''' </summary>
<Collection("SipServer")>
Public Class SearchCompareExportTests

    Public Sub New(ByVal server As SipServerFixture)
        Assert.True(VelneZa.SimpleInterface.InitServer(""))
        Assert.True(VelneZa.User.Login.Login("demo", "demo", Nothing, Nothing))
        VelneZa.ServerUserOptions.CreateOptions(VelneZa.User.Login.ActiveUser.Id)
        ' The number dialog reads the options database of the folder in use (see UserAppDataFixture).
        INavOptions.ExtendedInterface.Default.InitOptionsDB()
        LngSelect.LocalisationDb.Load(Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "bin", "Lng.db")))
    End Sub

    ''' <summary>Raises a control's Click as a mouse click on it does.</summary>
    Private Shared Sub ClickOn(ByVal form As Form, ByVal name As String)
        Dim c As Control = form.Controls.Find(name, True).Single()
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' A number search of a condition of ConditionMaker, sent straight to the server (the window's
    ''' ServerCommunicator.ExecutePatNoSearch adds values of MeGlob.Glob1); the new result table.
    ''' </summary>
    Private Shared Function NumberSearch(ByVal patNoLst As List(Of SearchArea.PatentNumberParser.TypePatNo)) As SearchArea.SearchResult
        Dim xml As String = ""
        Assert.True(VelneZa.SimpleInterface.ExecuteProcess(VelneZa.ServerObject.Type.ExecSearchPatNmbrLst,
            ConditionMaker.CreatePatNoCondition(patNoLst, 0), xml, 0, False, False), xml)
        Return SearchArea.SearchResult.Parse(xml)
    End Function

    Private Shared Function NumberSearch(ByVal numbers As String) As SearchArea.SearchResult
        Return NumberSearch(SearchArea.PatentNumberParser.GetPatNoList(numbers))
    End Function

    <Fact>
    Public Sub NumberDialogGivesBackTheNumbersOfAStoredSearchAndTheServerFindsThem()
        Dim dlg As FormSearchPatentNumber = FormSearchPatentNumber.Instance
        dlg.SetCond(ConditionMaker.CreatePatNoCondition(SearchArea.PatentNumberParser.GetPatNoList("EP 1120001, US-6500001 B1"), 0))
        ClickOn(dlg, "btnOk")

        Assert.True(dlg.isOK)
        Assert.Equal({"EP 1120001 ", "US 6500001 B1"}, dlg.patNoLst.Select(Function(p) p.cc & " " & p.docNo & " " & p.kd))
        Dim result As SearchArea.SearchResult = NumberSearch(dlg.patNoLst)
        Assert.Equal(2, result.MemCount)
        Assert.Equal(3, result.DocCount)
    End Sub

    ''' <summary>
    ''' A stored number search of the extended tab keeps its option (2: application number) when the
    ''' dialog opens on it.
    ''' </summary>
    <Fact>
    Public Sub NumberDialogKeepsTheOptionOfAStoredExtendedSearchWhenItOpens()
        Dim dlg As FormSearchPatentNumber = FormSearchPatentNumber.Instance
        Try
            dlg.SetCond(ConditionMaker.CreatePatNoCondition(SearchArea.PatentNumberParser.GetPatNoList("EP 1120001"), 2))
            Using ok As New Timer With {.Interval = 100}
                AddHandler ok.Tick, Sub()
                                        ok.Stop()
                                        ClickOn(dlg, "btnOk")
                                    End Sub
                ok.Start()
                dlg.ShowDialog()
            End Using

            Assert.True(dlg.isOK)
            Assert.Equal(2, CInt(dlg.searchOptions))
        Finally
            ' The shared dialog goes back to its simple tab for the next test that shows it.
            dlg.SetCond(ConditionMaker.CreatePatNoCondition(New List(Of SearchArea.PatentNumberParser.TypePatNo), 0))
        End Try
    End Sub

    <Fact>
    Public Sub ComparingTwoResultSetsGivesTheirIntersectionUnionAndDifference()
        Dim rst1 As New IxsaLix.Types.TypeResult(NumberSearch("DE 10001234 A1, EP 1120001").ResultSetId, "1")
        Dim rst2 As New IxsaLix.Types.TypeResult(NumberSearch("EP 1120001, US 6500001").ResultSetId, "2")
        Dim count = Function(op As String) As Long
                        Dim xml As String = ""
                        Assert.True(New ServerCommunicator().ExecuteProcess(VelneZa.ServerObject.Type.PatentGroup,
                            ConditionMaker.CreateCompareRstCondition(rst1, rst2, op), xml, 0), xml)
                        Return SearchArea.SearchResult.Parse(xml).MemCount
                    End Function

        Assert.Equal(1L, count("and"))
        Assert.Equal(3L, count("or"))
        Assert.Equal(1L, count("not"))
    End Sub

    <Fact>
    Public Sub CsvDownloadOfAResultHasOneQuotedLineAMemberWithItsExcelLink()
        Dim result As SearchArea.SearchResult = NumberSearch("EP 1120001, US 6500001")
        Dim csv As String = New ServerCommunicator().DownloadCSV(result.ResultSetId, False, False, ";", True, "HYPERLINK", False, False)
        Dim lines As String() = csv.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)

        Assert.Equal(2, lines.Length)
        Assert.StartsWith("""EP 1120001 B1"";""Mounting rail for solar modules on pitched roofs"";", lines(0))
        Assert.Contains("=HYPERLINK(", lines(1))

        Dim txt As String = New ServerCommunicator().DownloadDocNoLst(result.ResultSetId, True)
        Assert.Equal({"EP 1120001 B1", "US 6500001 B1"}, txt.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries))
    End Sub

    ''' <summary>
    ''' The TXT list of selected rows (members 11 and 12) has the plain "CC DocNo KD" lines, as the
    ''' list of a whole result has.
    ''' </summary>
    <Fact>
    Public Sub TxtDownloadOfSelectedMembersHasOnePlainNumberALine()
        Dim txt As String = New ServerCommunicator().DownloadDocNoLst({11, 12}, True)
        Assert.Equal({"EP 1120001 B1", "US 6500001 B1"}, txt.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries))
    End Sub

    ''' <summary>
    ''' The batch PDF export counts as running while its window is open, so the main window refuses
    ''' a second one until it is closed.
    ''' </summary>
    <Fact>
    Public Sub PdfExportRunsUntilItsWindowIsClosed()
        Call New PdfExportStarter().Export({New VelneZa.SipPatentMember(11, 11, "EP", "1120001", "B1")}, 1)
        Dim progress As Form = Application.OpenForms.OfType(Of FormPDFProgress).Single()
        Assert.True(PdfExportStarter.isRunning)
        progress.Close()
        Assert.False(PdfExportStarter.isRunning)
    End Sub

    ''' <summary>
    ''' The countries of the dialog's top list become the user's ranking; with one row a family the
    ''' result list shows the member of the best ranked country, else the first.
    ''' </summary>
    <Fact>
    Public Sub SetToTopRanksTheTopListsCountriesForTheMemberShownOfAFamily()
        Dim dlg As New FormSetToTop
        GetType(Form).GetMethod("OnLoad", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dlg, {EventArgs.Empty})
        Dim topList = CType(dlg.Controls.Find("ctrlTopList", True).Single(), RentaRia.DataGridViewExt)
        topList.Rows.Clear()
        topList.AddRow(14, {"US", "United States"})
        topList.AddRow(6, {"DE", "Germany"})
        ClickOn(dlg, "btnOk")

        Dim members As New Dictionary(Of Integer, SearchArea.PatentMember)
        For Each cc As String In {"JP", "DE", "US"}
            members.Add(members.Count, New SearchArea.PatentMember With {.CC = cc})
        Next
        Assert.Equal("US", New SetToTopList().Member(members).CC)
        members.Remove(2)
        Assert.Equal("DE", New SetToTopList().Member(members).CC)
        members.Remove(1)
        Assert.Equal("JP", New SetToTopList().Member(members).CC)
    End Sub

    ''' <summary>
    ''' The dialog's change goes to the server for the logged-in user: the next login needs the new
    ''' password and the old one fails.
    ''' </summary>
    <Fact>
    Public Sub ChangePasswordMakesTheNextLoginNeedTheNewPassword()
        Dim changePw = Function(oldPw As String, newPw As String) As Boolean
                           Dim dlg As New FormChangePw
                           dlg.Controls.Find("txtOldPw", True).Single().Text = oldPw
                           dlg.Controls.Find("txtNewPw", True).Single().Text = newPw
                           Return CBool(GetType(FormChangePw).GetMethod("ChangePw", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dlg, Nothing))
                       End Function
        Assert.True(VelneZa.User.Login.Login("colleague", "colleague", Nothing, Nothing))
        Try
            Assert.True(changePw("colleague", "secret7"))
            Assert.False(VelneZa.User.Login.Login("colleague", "colleague", Nothing, Nothing))
            Assert.True(VelneZa.User.Login.Login("colleague", "secret7", Nothing, Nothing))
        Finally
            Assert.True(changePw("secret7", "colleague"))
            Assert.True(VelneZa.User.Login.Login("demo", "demo", Nothing, Nothing))
        End Try
    End Sub
End Class
