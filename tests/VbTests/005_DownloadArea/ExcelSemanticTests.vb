Imports System.Reflection
Imports System.Windows.Forms
Imports DownloadArea

''' <summary>
''' The clever search and the Excel export dialog against the stand-in server. Both dialogs hand
''' their result to MeGlob.Glob1, which does not load on Mono, so the test takes the path below it.
''' Server data: DE 10001234 A1 (document 100), EP 1120001 A1 (document 101, member 11), additional field
''' 1 "Relevance".
''' </summary>
<Collection("SipServer")>
Public Class ExcelSemanticTests

    Public Sub New(ByVal server As SipServerFixture)
        Assert.True(VelneZa.SimpleInterface.InitServer(""))
        Assert.True(VelneZa.User.Login.Login("demo", "demo", Nothing, Nothing))
        VelneZa.ServerUserOptions.CreateOptions(VelneZa.User.Login.ActiveUser.Id)
        LngSelect.LocalisationDb.Load(Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "bin", "Lng.db")))
    End Sub

    Private Shared Function Run(ByVal target As Object, ByVal type As Type, ByVal name As String, ParamArray args() As Object) As Object
        Return type.GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, args)
    End Function

    ''' <summary>
    ''' The words of a patent's texts, as GlobalDeclarations1.StartCleverSearch collects them, fill
    ''' the dialog's list; double clicks join two of them to the phrase, which goes to the server as
    ''' serverFunct sends it (serverFunct then hands the result to MeGlob.Glob1).
    ''' </summary>
    <Fact>
    Public Sub CleverSearchForTheTopWordsOfAPatentFindsIt()
        Dim ftl As New VelneZa.DocDataDownload.FullTextLoader({101}, LngSelect.LocalisationDb.SelectedLng)
        Assert.True(ftl.Download())
        Using dlg As New FormSemantikSearch
            Run(dlg, GetType(Form), "OnLoad", EventArgs.Empty)
            dlg.BuildLst(KeyWords.KeyWords_Itf.GetWordLst({101}, ftl), {11})
            Dim lst As Control = dlg.Controls.Find("lstWords", True).Single()
            For row As Integer = 0 To 1
                Run(dlg, GetType(FormSemantikSearch), "lstWords_CellMouseDoubleClick", lst, New DataGridViewCellMouseEventArgs(0, row, 0, 0, New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0)))
            Next
            Dim phrase As String = dlg.Controls.Find("pnl", True).Single().Controls(0).Text
            Assert.Equal("rail or modules", phrase)

            Dim send As New Common.Data.XML.Manager()
            send.AddTable("par")
            send.AddNew()
            send.Value("usrid") = VelneZa.User.Login.ActiveUser.Id.ToString()
            send.Value("searchStr") = phrase
            send.AddTable("memLstCnt")
            send.AddNew()
            send.ValNum("memCnt") = 1
            send.AddTable("memIds")
            send.AddNew()
            send.ValNum("id") = 11
            Dim xml As String = ""
            Assert.True(VelneZa.SimpleInterface.ExecuteProcess(VelneZa.ServerObject.Type.SIP_CLEVER_SEARCH, send.Source, xml, 0, False, False), xml)
            Dim result As SearchArea.SearchResult = SearchArea.SearchResult.Parse(xml)
            result.LoadMore(50)
            Assert.Contains(11, result.MemberList.Values.Select(Function(m) m.MemId))
        End Using
    End Sub

    ''' <summary>
    ''' A double click on the word list's column header (row -1) adds no word and throws nothing.
    ''' </summary>
    <Fact>
    Public Sub CleverSearchDoubleClickOnTheListHeaderAddsNoWord()
        Using dlg As New FormSemantikSearch
            Run(dlg, GetType(Form), "OnLoad", EventArgs.Empty)
            dlg.BuildLst(New KeyWords.Word() {}, {11})
            Run(dlg, GetType(FormSemantikSearch), "lstWords_CellMouseDoubleClick", dlg.Controls.Find("lstWords", True).Single(), New DataGridViewCellMouseEventArgs(0, -1, 0, 0, New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0)))
            Assert.Equal("", dlg.Controls.Find("pnl", True).Single().Controls(0).Text)
        End Using
    End Sub

    ''' <summary>
    ''' A phrase that the parser refuses gives the parser's message only; the search button sends
    ''' nothing then.
    ''' </summary>
    <Fact>
    Public Sub CleverSearchOfAPhraseThatDoesNotParseShowsOnlyTheParserMessage()
        Dim errPos As Integer, errText As String = Nothing
        Assert.False(New SipTextSearch.QueryParsing().Parse("rail and (", errPos, errText))
        Dim shown As New List(Of String)
        Using dlg As New FormSemantikSearch, close As New Timer With {.Interval = 200}
            Run(dlg, GetType(Form), "OnLoad", EventArgs.Empty)
            dlg.BuildLst(New KeyWords.Word() {}, {11})
            dlg.Controls.Find("pnl", True).Single().Controls(0).Text = "rail and ("
            WordExportTests.CloseMessageBoxes(close, shown)
            close.Start()
            Run(dlg.Controls.Find("cmdStrtSearch", True).Single(), GetType(Control), "OnClick", EventArgs.Empty)
        End Using
        Assert.Equal({errText}, shown)
    End Sub

    ''' <summary>
    ''' The export dialog lists the server's additional fields on Load; a ticked one comes back from
    ''' the dialog's own GetSelAddFlds out of the list its ResultListData downloaded, and is a column
    ''' of the workbook of the documents. btnOk_Click runs these steps after reading the selection
    ''' from MeGlob.Glob1.FormOverView, which does not load on Mono.
    ''' </summary>
    <Fact>
    Public Sub ExcelExportOfSelectedDocumentsHasTheTickedAdditionalField()
        Dim file As String = Path.Combine(Path.GetTempPath(), "ExcelSemantic_" & Guid.NewGuid().ToString("N") & ".xlsx")
        Using dlg As New FormExcelExport
            Run(dlg, GetType(Form), "OnLoad", EventArgs.Empty)
            Dim fields = CType(dlg.Controls.Find("lstAddFlds", True).Single(), DataGridView)
            fields.Rows(0).Cells(0).Value = True
            InExport.ShowColumn.showCol = New InExport.ShowColumn.ColumnSelection With {.TitleCol = True}
            Dim resList = CType(GetType(FormExcelExport).GetField("resList", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg), InExport.ResultListData)
            resList.Download({100, 101})
            Assert.False(resList.HasError)
            Call New InExport.ExcelExport_v2().CreateExcelWorksheet(resList, resList.ImageList, resList.PatentList, True, file,
                CType(Run(dlg, GetType(FormExcelExport), "GetSelAddFlds"), List(Of VelneZa.AdditionalField)), Nothing)
        End Using
        Try
            Using doc = DocumentFormat.OpenXml.Packaging.SpreadsheetDocument.Open(file, False)
                Dim sst = doc.WorkbookPart.SharedStringTablePart.SharedStringTable.ChildElements
                Dim rows = doc.WorkbookPart.WorksheetParts.First().Worksheet.Descendants(Of DocumentFormat.OpenXml.Spreadsheet.Row).Select(
                    Function(r) r.Elements(Of DocumentFormat.OpenXml.Spreadsheet.Cell).Select(Function(c) If(c.DataType IsNot Nothing AndAlso
                        c.DataType.Value = DocumentFormat.OpenXml.Spreadsheet.CellValues.SharedString, sst(CInt(c.InnerText)).InnerText, c.InnerText)).ToList()).ToList()
                Assert.Equal({"DocNo", "Title", "Relevance"}, rows(0))
                Assert.Equal({"DE 10001234 A1", "Mounting rail for solar modules"}, rows.Single(Function(r) r(0) = "DE 10001234 A1").Take(2))
                Assert.Equal(3, rows.Count)
            End Using
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    ''' <summary>
    ''' The dialog opens with its button labelled "Select all"; the first click on it checks every
    ''' column box.
    ''' </summary>
    <Fact>
    Public Sub TheFirstClickOnSelectAllChecksEveryColumn()
        Using dlg As New FormExcelExport
            Run(dlg, GetType(Form), "OnLoad", EventArgs.Empty)
            Dim button As Control = dlg.Controls.Find("btnChkAll", True).Single()
            Assert.Equal(LngSelect.My.Resources.strings.selectAll, button.Text)
            Run(button, GetType(Control), "OnClick", EventArgs.Empty)
            Assert.All({"chkBxTitle", "chkBxAbst", "chkBxApplicant", "chkBxIPC", "chkPriority"},
                       Sub(name) Assert.True(CType(dlg.Controls.Find(name, True).Single(), CheckBox).Checked, name))
        End Using
    End Sub

    ''' <summary>
    ''' The dialog keeps its ResultListData for its life and each OK downloads into it again, so a
    ''' second export of the same dialog writes a workbook of its own documents, as the first does.
    ''' </summary>
    <Fact>
    Public Sub SecondExcelExportOfTheSameDialogWritesItsDocuments()
        Using dlg As New FormExcelExport
            Run(dlg, GetType(Form), "OnLoad", EventArgs.Empty)
            InExport.ShowColumn.showCol = New InExport.ShowColumn.ColumnSelection With {.TitleCol = True, .IpcCol = True}
            Dim resList = CType(GetType(FormExcelExport).GetField("resList", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg), InExport.ResultListData)
            For Each docIds As Integer() In {({100, 101}), ({101})}
                Dim file As String = Path.Combine(Path.GetTempPath(), "ExcelSemantic_" & Guid.NewGuid().ToString("N") & ".xlsx")
                resList.Download(docIds)
                Assert.False(resList.HasError)
                Call New InExport.ExcelExport_v2().CreateExcelWorksheet(resList, resList.ImageList, resList.PatentList, True, file, New List(Of VelneZa.AdditionalField), Nothing)
                Using doc = DocumentFormat.OpenXml.Packaging.SpreadsheetDocument.Open(file, False)
                    Dim sst = doc.WorkbookPart.SharedStringTablePart.SharedStringTable.ChildElements
                    Assert.Equal(If(docIds.Length = 2, {"DE 10001234 A1", "EP 1120001 A1"}, {"EP 1120001 A1"}),
                        doc.WorkbookPart.WorksheetParts.First().Worksheet.Descendants(Of DocumentFormat.OpenXml.Spreadsheet.Row).Skip(1).Select(
                            Function(r) sst(CInt(r.Elements(Of DocumentFormat.OpenXml.Spreadsheet.Cell).First().InnerText)).InnerText).OrderBy(Function(t) t))
                End Using
                IO.File.Delete(file)
            Next
        End Using
    End Sub
End Class
