Imports System.Windows.Forms
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

''' <summary>
''' The evaluation import from an .xlsx sheet (headers as 029's export writes them): the file
''' dialog is answered by a timer, which then reads the review list and presses Import.
''' </summary>
<Collection("SipServer")>
Public Class InImportTests
    Implements IClassFixture(Of UserAppDataFixture), IDisposable

    ''' <summary>
    ''' A new file name for each test instance, so runs never share a sheet; Dispose removes it.
    ''' </summary>
    Private ReadOnly file As String = Path.Combine(Path.GetTempPath(), "InImportTest_" & Guid.NewGuid().ToString("N") & ".xlsx")

    Public Sub New(ByVal server As SipServerFixture)
        ' Runs before each test: the import needs the server and a logged-in user.
        Assert.True(VelneZa.SimpleInterface.InitServer(""))
        Assert.True(VelneZa.User.Login.Login("demo", "demo", Nothing, Nothing))
    End Sub

    ''' <summary>
    ''' Each argument is one row and each string one cell, in column order. The text sits in the
    ''' cell itself with type String, and there is no shared string table.
    ''' </summary>
    Private Sub WriteSheet(ParamArray rows As String()())
        Using doc As SpreadsheetDocument = SpreadsheetDocument.Create(file, SpreadsheetDocumentType.Workbook)
            Dim wb As WorkbookPart = doc.AddWorkbookPart()
            wb.Workbook = New Workbook()
            Dim ws As WorksheetPart = wb.AddNewPart(Of WorksheetPart)()
            ws.Worksheet = New Worksheet(New SheetData(rows.Select(Function(r) New Row(r.Select(
                Function(t) New Cell With {.DataType = CellValues.String, .CellValue = New CellValue(t)})))))
            ' GetIdOfPart needs the worksheet part added above; the sheet entry links the workbook
            ' to it by that relationship id.
            wb.Workbook.AppendChild(New Sheets(New Sheet With {.Id = wb.GetIdOfPart(ws), .SheetId = 1, .Name = "Sheet1"}))
        End Using
    End Sub

    <Fact>
    Public Sub ImportWritesTheCommentsAndStatusesAndMarksAnUnknownPatent()
        ' The header row names the columns the import reads.
        WriteSheet({"DocNo", "Title", "last Document Comment", "last Document Comment Status"},
                   {"US 6500001 B1", "Solar module mounting rail", "fits our rail", "Important"},
                   {"XX 1234567 A1", "", "not in the data", "Checked"},
                   {"DE 10001234 A1", "", "check claim 2", "Checked"})
        Dim review As List(Of DataGridViewRow) = Nothing
        Dim other As String = ""
        ' A Forms timer ticks on the UI thread while the modal dialogs of ImportEval run their own
        ' message loops, so each tick can drive whatever dialog is showing.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                Dim all = Function(c As Windows.Forms.Control) c.Controls.Cast(Of Windows.Forms.Control)()
                For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Visible).ToList()
                    ' Takes two levels of controls, each child's children followed by the child
                    ' itself.
                    Dim controls As List(Of Windows.Forms.Control) = all(f).SelectMany(Function(c) all(c).Concat({c})).ToList()
                    ' The file dialog is matched by type name and title. The path goes into the
                    ' editable combo, and Open is clicked through BeginInvoke, so the click runs
                    ' after this tick returns.
                    If f.GetType().Name = "DialogForm" AndAlso f.Text = "Open Excel File" Then
                        controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                        f.BeginInvoke(New MethodInvoker(AddressOf controls.OfType(Of Button).First(Function(b) b.Text = "Open").PerformClick))
                    ElseIf f.Name = "FormExcelEvalImport" AndAlso review Is Nothing Then
                        review = controls.OfType(Of DataGridView).Single().Rows.Cast(Of DataGridViewRow).ToList()
                        f.BeginInvoke(New MethodInvoker(AddressOf controls.OfType(Of Button).First(Function(b) b.Text = "Import").PerformClick))
                    ElseIf TypeOf f Is Common.Forms.DialogBox Then
                        other = f.Text
                        f.Close()
                    End If
                Next
            End Sub
        timer.Start()
        Dim patNos As String = ""
        ' Blocks until the dialogs are done, then returns the imported document numbers in patNos.
        Dim imported As Boolean = New InImport.ExcelEvalImport().ImportEval(New IxsaLix.Types.User(VelneZa.User.Login.ActiveUser.Id, VelneZa.User.Login.ActiveUser.Name), patNos)
        timer.Dispose()

        Assert.Equal("", other)
        Assert.True(imported)
        ' Each imported number is preceded by a line break, and the unknown one is left out.
        Assert.Equal(vbNewLine & "US 6500001 B1" & vbNewLine & "DE 10001234 A1", patNos)
        ' The unknown number is listed in red; the others carry their status picture.
        Dim unknown As DataGridViewRow = review.Single(Function(r) CStr(r.Cells("clmnDocNo").Value) = "XX 1234567 A1")
        Assert.Equal(System.Drawing.Color.Red, unknown.Cells("clmnDocNo").Style.ForeColor)
        Assert.Equal("Document not found!", unknown.Cells("clmnDocNo").ToolTipText)
        ' The other two rows are not marked red.
        Assert.Equal(2, review.Where(Function(r) r.Cells("clmnDocNo").Style.ForeColor <> System.Drawing.Color.Red).Count())

        Dim us = VelneZa.ServerDocComment.GetCommentList(103, 12).Values.Single()
        ' The status names in the sheet come back as status ids: Important as 1 and Checked as 2.
        Assert.Equal({"fits our rail", "1"}, {us.Comment, us.StatId.ToString()})
        Dim de = VelneZa.ServerDocComment.GetCommentList(100, 10).Values.Single()
        Assert.Equal({"check claim 2", "2"}, {de.Comment, de.StatId.ToString()})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' IO.File is needed because the field named file hides File here; File.Delete does not
        ' throw when the file is already gone.
        IO.File.Delete(file)
    End Sub
End Class
