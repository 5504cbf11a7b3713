Imports System.Windows.Forms
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports InExport

''' <summary>
''' The Excel exports: a result list of the stand-in server's patents (DE A1 100 of family 1 and
''' US 201 of family 3) as the export dialog downloads and writes it, and the analysis exports
''' with the lists their callers hand in, each saved through the file dialog that a timer answers.
''' </summary>
<Collection("SipServer")>
Public Class InExportTests
    Implements IClassFixture(Of UserAppDataFixture), IDisposable

    ''' <summary>
    ''' A new GUID for each test instance gives every test its own workbook path under the temp
    ''' folder, and Dispose deletes it.
    ''' </summary>
    Private ReadOnly file As String = Path.Combine(Path.GetTempPath(), "InExportTest_" & Guid.NewGuid().ToString("N") & ".xlsx")

    Public Sub New(ByVal server As SipServerFixture)
        Assert.True(VelneZa.SimpleInterface.InitServer(""))
        Assert.True(VelneZa.User.Login.Login("demo", "demo", Nothing, Nothing))
        ' The localisation database is read from bin/Lng.db, two directories up from the test's
        ' base directory.
        LngSelect.LocalisationDb.Load(Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "bin", "Lng.db")))
    End Sub

    ''' <summary>The cell texts of the sheet, row by row (shared strings resolved).</summary>
    Private Function ReadSheet() As List(Of List(Of String))
        ' Opens the workbook read-only (False) and reads only its first sheet.
        Using doc As SpreadsheetDocument = SpreadsheetDocument.Open(file, False)
            Dim wb As WorkbookPart = doc.WorkbookPart
            ' The first Sheet element in the workbook gives a relationship id, which resolves to
            ' that sheet's WorksheetPart.
            Dim ws As WorksheetPart = CType(wb.GetPartById(wb.Workbook.Descendants(Of Sheet).First().Id), WorksheetPart)
            ' A workbook without a shared string table gets an empty list, so only cells that are
            ' not shared strings can be read.
            Dim strings As List(Of String) = If(wb.SharedStringTablePart Is Nothing, New List(Of String),
                wb.SharedStringTablePart.SharedStringTable.Elements(Of SharedStringItem).Select(Function(s) s.InnerText).ToList())
            ' A shared-string cell stores an index into the table, so a CellValue of "3" becomes
            ' strings(3); other cells return their text unchanged. Only Cell elements that exist
            ' are listed, so a row with absent cells yields a shorter list and later values move
            ' left.
            Return ws.Worksheet.Descendants(Of Row).Select(Function(r) r.Elements(Of Cell).Select(
                Function(c) If(c.DataType IsNot Nothing AndAlso c.DataType.Value = CellValues.SharedString,
                               strings(CInt(c.CellValue.Text)), c.CellValue.Text)).ToList()).ToList()
        End Using
    End Function

    ''' <summary>Runs export while a timer saves the file dialog it opens as the test's file.</summary>
    Private Sub SaveAs(ByVal export As Action)
        ' The flag makes the tick answer the dialog only once, even though the timer keeps ticking
        ' until export returns.
        Dim saved As Boolean = False
        ' This is the Windows Forms Timer, which ticks on the UI thread. It therefore runs inside
        ' the message loop of the modal file dialog that export opens.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                Dim dlg As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = "DialogForm")
                If dlg Is Nothing OrElse saved Then Return
                saved = True
                Dim all = Function(c As Windows.Forms.Control) c.Controls.Cast(Of Windows.Forms.Control)()
                ' Collects the dialog's children and their children, two levels deep, which is
                ' where the file name box and the Save button are searched for.
                Dim controls As List(Of Windows.Forms.Control) = all(dlg).SelectMany(Function(c) all(c).Concat({c})).ToList()
                ' The editable combo box (DropDown style) is the file name field; it gets the
                ' test's path.
                controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                ' BeginInvoke posts the Save click, so it runs after this tick handler has
                ' returned.
                dlg.BeginInvoke(New MethodInvoker(AddressOf controls.OfType(Of Button).First(Function(b) b.Text = "Save").PerformClick))
            End Sub
        timer.Start()
        export()
        timer.Dispose()
        ' If no visible DialogForm showed up while export ran, the test fails here.
        Assert.True(saved)
    End Sub

    <Fact>
    Public Sub ResultListExportHoldsThePatentsDataOfTheChosenColumns()
        ' With MaxPatFamCnt 2, the family cell lists two members; PdfDocLink adds the PDF-Link
        ' column.
        showCol = New ShowColumn.ColumnSelection With {.TitleCol = True, .FiledCol = True, .PubCol = True, .AppCol = True,
            .LegalStatCol = True, .FamIdCol = True, .FamCol = True, .MaxPatFamCnt = 2, .PdfDocLink = True}
        Dim resList As New ResultListData(ResultListData.ExportType.Excel)
        resList.Download({100, 201})
        Assert.False(resList.HasError)
        Assert.False(resList.Cancelled)
        Call New ExcelExport_v2().CreateExcelWorksheet(resList, resList.ImageList, resList.PatentList, True, file, New List(Of VelneZa.AdditionalField), Nothing)

        Dim rows = ReadSheet()
        Assert.Equal({"DocNo", "Title", "Filed", "Published", "Applicant", "Legal Status", "PDF-Link", "FamId", "Patent Family"}, rows(0))
        ' One header row plus one row for each of the two downloaded patents.
        Assert.Equal(3, rows.Count)
        Dim de = rows.Single(Function(r) r(0) = "DE 10001234 A1")
        ' Skip(1).Take(5) covers the Title through Legal Status columns.
        Assert.Equal({"Mounting rail for solar modules", "2000.01.20", "2001.07.26", "Sunfix AG", "Published"}, de.Skip(1).Take(5))
        ' Index 7 is the FamId column of the header.
        Assert.Equal("1", de(7))
        ' The family column lists at most MaxPatFamCnt members, in order.
        Assert.Equal("DE 10001234 A1" & vbCrLf & "EP 1120001 A1" & vbCrLf, de(8).Replace(Environment.NewLine, vbCrLf))
        Assert.Equal({"US 5800000 A", "Rack system for photovoltaic arrays", "1996.05.20", "1998.09.01", "Rack Systems Corp", "Granted"},
                     rows.Single(Function(r) r(0) = "US 5800000 A").Take(6))

        ' The document number and the PDF column link to the document's PDF.
        Using doc As SpreadsheetDocument = SpreadsheetDocument.Open(file, False)
            Dim ws As WorksheetPart = doc.WorkbookPart.WorksheetParts.First()
            ' Maps each hyperlink's cell reference, such as "A2", to the URI of its relationship
            ' in the worksheet part.
            Dim links = ws.Worksheet.Descendants(Of Hyperlink).ToDictionary(Function(h) h.Reference.Value, Function(h) ws.HyperlinkRelationships.First(Function(x) x.Id = h.Id).Uri.ToString())
            ' Sheet rows are 1-based and the header is row 1, so the list index is one less than
            ' the row number: for example, index 1 is row 2.
            Dim row As Integer = rows.IndexOf(de) + 1
            Assert.Equal("http://www.imageserver1.example/PDF.aspx?cc=DE&docno=10001234&kd=A1", links("A" & row))
            ' Column G is the seventh header, PDF-Link, and it must point to the same URI as the
            ' document number in column A.
            Assert.Equal(links("A" & row), links("G" & row))
        End Using
    End Sub

    ''' <summary>
    ''' The classes, folders, last document comment and legal status of DE 19750000 A1 (200, dead, in
    ''' folder Hooks) and US 5800000 A (201, in folder Rails), with those boxes of the dialog ticked.
    ''' </summary>
    <Fact>
    Public Sub ResultListExportHoldsClassesFoldersCommentStatusAndLegalStatusByName()
        showCol = New ShowColumn.ColumnSelection With {.LegalStatCol = True, .IpcCol = True, .CpcCol = True, .SgtCol = True, .CmtDocCol = True}
        Dim resList As New ResultListData(ResultListData.ExportType.Excel)
        resList.Download({200, 201})
        Call New ExcelExport_v2().CreateExcelWorksheet(resList, resList.ImageList, resList.PatentList, True, file, New List(Of VelneZa.AdditionalField), Nothing)

        Dim rows = ReadSheet()
        Assert.Equal({"DocNo", "Legal Status", "IPC", "CPC", "Segment", "last Document Comment", "last Document Comment Status"}, rows(0).Take(7))
        ' Takes the six cells after DocNo, trimmed, with line breaks turned into "|". A
        ' multi-valued cell such as CPC then compares as one string, for example "H01M
        ' 10/00|Y02E".
        Dim cells = Function(docNo As String) rows.Single(Function(r) r(0) = docNo).Skip(1).Take(6).Select(Function(c) c.Trim().Replace(Environment.NewLine, "|"))
        Assert.Equal({"Dead", "E", "E", "Demo network\Solar mounting\Hooks", "Hook holds the rail like ours", "Important"}, cells("DE 19750000 A1"))
        Assert.Equal({"Granted", "H01M 10/00", "H01M 10/00|Y02E", "Demo network\Solar mounting\Rails", "Rack without groove", "Checked"}, cells("US 5800000 A"))
    End Sub

    <Fact>
    Public Sub TopClassificationExportWritesCodeDescriptionAndCounts()
        Dim list As New List(Of IxsaLix.Types.Analyse.ClassificationExport) From {
            New IxsaLix.Types.Analyse.ClassificationExport With {.Cls = "H02S 20/23", .Dsc = "Mounting on roofs", .Cnt = 3, .TotalCnt = "7"},
            New IxsaLix.Types.Analyse.ClassificationExport With {.Cls = "F24S 25/60", .Dsc = "Fixing of collectors", .Cnt = 1, .TotalCnt = "2"}}
        ' Start opens a save dialog, which SaveAs answers with the test's file.
        SaveAs(Sub() Call New InExport.Analyse.ClassificationExport().Start(list, ""))

        Dim rows = ReadSheet()
        ' Row 0 is the header, which starts with "IPC / CPC". Data rows follow in list order, with
        ' code, description, Cnt and TotalCnt.
        Assert.Equal("IPC / CPC", rows(0)(0))
        Assert.Equal({"H02S 20/23", "Mounting on roofs", "3", "7"}, rows(1))
        Assert.Equal({"F24S 25/60", "Fixing of collectors", "1", "2"}, rows(2))
    End Sub

    <Fact>
    Public Sub ApplicantsPerYearExportWritesOneRowAnApplicantUnderTheYears()
        ' As the applicants-per-year analysis answers: a table an applicant, a row (name, id, year, count) a year.
        Dim xml As String = "<RN><a1><Row><name>SUNFIX</name><id>101</id><year>2001</year><count>4</count></Row>" &
            "<Row><name>SUNFIX</name><id>101</id><year>2002</year><count>1</count></Row></a1>" &
            "<a2><Row><name>MONTAGE</name><id>102</id><year>2001</year><count>1</count></Row>" &
            "<Row><name>MONTAGE</name><id>102</id><year>2002</year><count>0</count></Row></a2></RN>"
        SaveAs(Sub() Call New InExport.Analyse.ApplicantExport().Start(xml, ""))

        Dim rows = ReadSheet()
        ' The header's first cell is empty and the years follow. Each applicant's counts sit under
        ' their year, for example SUNFIX has 4 in 2001 and 1 in 2002.
        Assert.Equal({"", "2001", "2002"}, rows(0))
        Assert.Equal({"SUNFIX", "4", "1"}, rows(1))
        Assert.Equal({"MONTAGE", "1", "0"}, rows(2))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' File.Delete raises no error when the file was never written.
        IO.File.Delete(file)
    End Sub
End Class
