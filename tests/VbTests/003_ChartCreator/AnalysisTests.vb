Imports System.Windows.Forms
Imports ChartCreator
Imports Common.Controls
Imports VelneZa
Imports VelneZa.Analyse
Imports VelneZa.SpecificClasses.Analyse

''' <summary>
''' The analyses of a result table made from folder "Solar mounting" of the stand-in server (process
''' 119): members 10, 21 and 22 of families 1 (DE 2000, with EP, US, WO and JP members), 2 (DE 1997,
''' dead) and 3 (US 1996, Rack Systems).
''' </summary>
<Collection("SipServer")>
Public Class AnalysisTests
    Implements IClassFixture(Of UserAppDataFixture)

    Private ReadOnly tab As Long

    Public Sub New(ByVal server As SipServerFixture)
        Assert.True(SimpleInterface.InitServer(""))
        Assert.True(User.Login.Login("demo", "demo", Nothing, Nothing))
        tab = ResultTableOfFolder(100000011)
    End Sub

    ''' <summary>The result table of a folder's members, made as 005 makes it (process 119).</summary>
    Private Shared Function ResultTableOfFolder(ByVal sgtId As Long) As Long
        Dim x As New Common.Data.XML.Manager
        x.AddTable("info")
        x.AddNew()
        x.ValNum("sgtId") = sgtId
        x.ValNum("action") = 2
        Dim res As String = ""
        Assert.True(SimpleInterface.ExecuteProcess(ServerObject.Type.CreateSvrTabFromSgt, x.Source, res, 0, False, False))
        Return CLng(Xml.Linq.XElement.Parse(res).Element("info").Element("V").Attribute("svrtabid").Value)
    End Function

    ''' <summary>The rows' values of the columns, joined by "|", in name order (column 1 or 2).</summary>
    Private Shared Function Cells(ByVal grid As SipExtendedView, ParamArray columns() As Integer) As String()
        Return grid.Rows.Cast(Of SipViewRow)().Select(Function(r) String.Join("|", columns.Select(Function(c) CStr(r.Cells(c).Value)))).OrderBy(Function(s) s).ToArray()
    End Function

    ''' <summary>The first control of the type in the form (the forms keep theirs Friend).</summary>
    Private Shared Function Find(Of T As Control)(ByVal parent As Control) As T
        For Each c As Control In parent.Controls
            If TypeOf c Is T Then Return DirectCast(c, T)
            Dim inner As T = Find(Of T)(c)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    Private Shared Function Grid(ByVal frm As Form) As SipExtendedView
        Return Find(Of SipExtendedView)(frm)
    End Function

    Private Shared Function Row(ByVal grid As SipExtendedView, ByVal column As Integer, ByVal value As String) As SipViewRow
        Return grid.Rows.Cast(Of SipViewRow)().Single(Function(r) CStr(r.Cells(column).Value) = value)
    End Function

    ''' <summary>
    ''' The list counts members: 10 and 21 are in E (of its 8 members in all), 22 in H01M 10/00.
    ''' </summary>
    <Fact>
    Public Sub TopIpcListShowsTheClassesOfTheMembersWithTheirShareOfAllPatents()
        Dim frm As FormTopIpc = New ChartCreator_Itf().CreateIpcLst(tab, 100)
        Dim until As Date = Now.AddSeconds(20)
        While Find(Of SipProgressBar)(frm).Visible OrElse Not Grid(frm).Visible
            Application.DoEvents()
            Assert.True(Now < until)
        End While
        Assert.Equal({"E|2", "H01M 10/00|1"}, Cells(Grid(frm), 1, 3))
        Assert.Equal(25.0, CDbl(Row(Grid(frm), 1, "E").Cells(4).Value))
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' Chooses level 3 and clicks Change while the list still fills: the click is handled in the
    ''' fill's DoEvents, and the reload's steps with it before the fill goes on. The rows' keys then.
    ''' </summary>
    Private Shared Function KeysAfterLevelChangedWhileFilling(ByVal frm As Form) As Long()
        Dim ctl As Func(Of String, Control) = Function(name) DirectCast(frm.GetType().GetProperty(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm), Control)
        DirectCast(ctl("chkUseLvl"), CheckBox).Checked = True
        DirectCast(ctl("cmbIpcLvl"), ComboBox).SelectedIndex = 2
        Dim loading As SipProgressBar = Find(Of SipProgressBar)(frm)
        Dim done As Func(Of Boolean) = Function() Not loading.Visible AndAlso Grid(frm).Visible
        Dim until As Date = Now.AddSeconds(20)
        Dim changed As Boolean = False
        AddHandler Grid(frm).RowsAdded,
            Sub()
                If changed Then Return
                changed = True
                frm.BeginInvoke(New MethodInvoker(
                    Sub()
                        SearchAreaTests.ClickOn(ctl("cmdChange"))
                        While Not done() AndAlso Now < until
                            Application.DoEvents()
                        End While
                    End Sub))
            End Sub
        While Not (changed AndAlso done())
            Application.DoEvents()
            Assert.True(Now < until)
        End While
        Return Grid(frm).Rows.Cast(Of SipViewRow)().Select(Function(r) CLng(r.Key)).OrderBy(Function(k) k).ToArray()
    End Function

    ''' <summary>The list holds the classes of level 3 alone.</summary>
    <Fact>
    Public Sub TopClassListChangedWhileFillingShowsTheNewLevelAlone()
        Dim classes As New List(Of ClassEty)
        Assert.True(New ServerTopClassification().GetClasses(tab, True, False, 3, classes, 100))
        Call New ChartCreator_Itf().CreateTopIpc(False, True, tab, Nothing)
        Dim frm As FormTopClass = Application.OpenForms.OfType(Of FormTopClass)().Single()
        Assert.Equal(classes.Select(Function(c) CLng(c.IpcId)).OrderBy(Function(k) k), KeysAfterLevelChangedWhileFilling(frm))
        frm.Dispose()
    End Sub

    ''' <summary>The Top IPC list likewise holds the classes of level 3 alone.</summary>
    <Fact>
    Public Sub TopIpcListChangedWhileFillingShowsTheNewLevelAlone()
        Dim classes As New List(Of ClassEty)
        Assert.True(New ServerTopClassification().GetClasses(tab, True, True, 3, classes, 100))
        Dim frm As FormTopIpc = New ChartCreator_Itf().CreateIpcLst(tab, 100)
        Assert.Equal(classes.Select(Function(c) CLng(c.IpcId)).OrderBy(Function(k) k), KeysAfterLevelChangedWhileFilling(frm))
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' Class codes sort by their letters as well as their numbers, a run of digits at a time.
    ''' </summary>
    <Fact>
    Public Sub ClassNodesSortByLettersAndNumbers()
        Dim nodes As TreeNode() = {"H01M 31/02", "H01L 31/10", "H01L 9/10", "H01L 31/02"}.Select(Function(t) New TreeNode(t)).ToArray()
        Array.Sort(nodes, New ChartCreator.NodeSorter)
        Assert.Equal({"H01L 9/10", "H01L 31/02", "H01L 31/10", "H01M 31/02"}, nodes.Select(Function(n) n.Text))
    End Sub

    ''' <summary>
    ''' With smart select, unchecking a child of the checked root unchecks the root as well, so OK
    ''' then sends only that child, checked again, not the root that holds it.
    ''' </summary>
    <Fact>
    Public Sub SmartSelectSendsNoAncestorThatUncheckingAChildCleared()
        Dim frm As FormTopIpc = New ChartCreator_Itf().CreateIpcLst(tab, 100)
        Dim tree As TreeView = Find(Of TreeView)(frm)
        Dim until As Date = Now.AddSeconds(20)
        While tree.Nodes.Count = 0 OrElse tree.Nodes(0).Nodes.Count < 2
            Application.DoEvents()
            Assert.True(Now < until)
        End While
        Dim sent As IPCSelect.IPCItem() = Nothing
        AddHandler frm.AddToSearch, Sub(lst, ecla, cpc, ico, ipc, smrt) sent = lst
        frm.SmartSelect = True
        Dim root As TreeNode = tree.Nodes(0)
        root.Checked = True
        root.Nodes(1).Checked = False
        root.Nodes(1).Checked = True
        SearchAreaTests.ClickOn(frm, "btnOk")
        Assert.Equal({root.Nodes(1).Text}, sent.Select(Function(i) i.Text))
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' Folder "Rails" holds families 1 and 3: Montage has one of its two families there.
    ''' </summary>
    <Fact>
    Public Sub AutomaticApplicantGroupsAreRankedWithTheirShare()
        Dim frm As FormTopAppAutoClass = New ChartCreator_Itf().StartTopApplicantAutomaticClassification(ResultTableOfFolder(100000012))
        Assert.Equal({"MONTAGE|1", "RACK SYSTEMS|1", "SUNFIX|1"}, Cells(Grid(frm), 2, 3))
        Assert.Equal(50.0, CDbl(Row(Grid(frm), 2, "MONTAGE").Cells(4).Value))
        Assert.Equal(100.0, CDbl(Row(Grid(frm), 2, "SUNFIX").Cells(4).Value))
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub UserApplicantGroupsAreCountedInTheTable()
        Dim frm As FormTopAppUserClass = New ChartCreator_Itf().StartTopApplicantUserClassification(tab)
        Assert.Contains("Competitors|1", Cells(Grid(frm), 2, 3))
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' Families filed 1996 to 1999 leave family 1 (2000) out; its applicants then do not count.
    ''' </summary>
    <Fact>
    Public Sub TopApplicantsPerYearListTheApplicantsOfThePeriod()
        Dim itf As New ChartCreator_Itf
        itf.StartTopApplicantsPerYear(tab, 1996, 1999, ApplicantAnalise.AutomaticClassification, False, AnalyseDate.Filed, Nothing)
        Dim frm = Application.OpenForms.OfType(Of ApplicantsOverviewForm)().Single()
        Assert.Equal({"MONTAGE|1", "RACK SYSTEMS|1"}, Cells(Grid(frm), 2, 3))
        itf.Dispose()
    End Sub

    <Fact>
    Public Sub ChartCountsComeBackPerCountryYearStatusClassAndFolder()
        Dim cc As New List(Of AnalyseEntry)
        Assert.True(New ServerTopCountries().GetCountries(cc, tab, CountryAnalise.Countrys, False))
        Assert.Equal({"6:2", "14:2", "7:1", "12:1", "15:1"}, cc.Select(Function(c) c.Id & ":" & c.Count))

        Dim years As New List(Of AnalyseEntry)
        Assert.True(New ServerTopPatentsPerYear().GetPatentsPerYear(tab, False, 1996, 2000, years, AnalyseDate.Filed))
        Assert.Equal({"1996:1", "1997:1", "1998:0", "1999:0", "2000:1"}, years.Select(Function(y) y.Name & ":" & y.Count))

        Dim ls As New List(Of LegalStatusEntry)
        Assert.True(New ServerTopLegalStatus().GetLegalStatus(tab, False, ls))
        Assert.Equal({0L, 2L, 1L, 0L}, {ls(0).Published, ls(0).Granted, ls(0).Dead, ls(0).Utility})

        Dim cpc As New List(Of ClassEty)
        Assert.True(New ServerTopClassification().GetClasses(tab, False, False, 0, cpc, 100))
        Assert.Equal({"100010:2", "100019:2", "100022:2"}, cpc.Select(Function(c) c.IpcId & ":" & c.Cnt))

        Dim folders As New List(Of AnalyseEntry)
        Assert.True(New ServerTopSegments().GetTopSegments(100000011, 0, 0, True, AnalyseDate.NOTSET, folders))
        Assert.Equal({"Rails:2:2:0", "Hooks:1:0:1"}, folders.Cast(Of AnalyseLegalStatusEntry).Select(Function(f) f.Name & ":" & f.Count & ":" & f.GrantedCount & ":" & f.DeadCount))
    End Sub

    ''' <summary>
    ''' Members count alone, only the chosen ones, and a year follows the date type asked for.
    ''' </summary>
    <Fact>
    Public Sub MembersSelectionAndDateTypeChangeTheCounts()
        Dim cc As New List(Of AnalyseEntry)
        Assert.True(New ServerTopCountries().GetCountries(cc, tab, CountryAnalise.Countrys, True, {10, 21}))
        Assert.Equal({"6:2"}, cc.Select(Function(c) c.Id & ":" & c.Count))

        Dim years As New List(Of AnalyseEntry)
        Assert.True(New ServerTopPatentsPerYear().GetPatentsPerYear(tab, False, 1998, 2001, years, AnalyseDate.Published))
        Assert.Equal({"1998:1", "1999:1", "2000:0", "2001:1"}, years.Select(Function(y) y.Name & ":" & y.Count))

        Dim ipc As New List(Of ClassEty)
        Assert.True(New ServerTopClassification().GetClasses(tab, True, False, 3, ipc, 100))
        Assert.Equal({"100010:2", "100018:2"}, ipc.Select(Function(c) c.IpcId & ":" & c.Cnt))
    End Sub
End Class
