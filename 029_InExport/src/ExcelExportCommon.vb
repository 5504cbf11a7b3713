Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

''' <summary>
''' What the Excel exports share: the file choice, the workbook with its one sheet and the styles.
''' </summary>
Public Class ExcelExportCommon

    ''' <summary>Style of content cells: text wrapped, at the top of the cell.</summary>
    Public Const StyleWrap As UInteger = 1
    ''' <summary>Style of header cells: bold.</summary>
    Public Const StyleBold As UInteger = 2
    ''' <summary>Style of linked cells: blue, underlined, wrapped.</summary>
    Public Const StyleLink As UInteger = 3

    ''' <summary>
    ''' Asks for the file to write; "" when the user cancels.
    ''' </summary>
    Public Shared Function GetFilePath() As String
        Using sfd As New SaveFileDialog
            sfd.Filter = "Excel (*.xlsx)|*.xlsx"
            sfd.DefaultExt = "xlsx"
            sfd.FileName = "Export_" & DateTime.Now.ToString("yyyyMMdd_HHmmss")
            If sfd.ShowDialog() = DialogResult.OK Then Return sfd.FileName
        End Using
        Return ""
    End Function

    ''' <summary>
    ''' Creates the workbook at filePath with styles, a shared string table and one sheet named
    ''' sheetName, whose part is returned in wsPart; the caller fills it and disposes the document.
    ''' </summary>
    Friend Shared Function CreateWorkbook(filePath As String, sheetName As String, ByRef wsPart As WorksheetPart) As SpreadsheetDocument
        Dim doc As SpreadsheetDocument = SpreadsheetDocument.Create(filePath, SpreadsheetDocumentType.Workbook)
        Dim wbPart As WorkbookPart = doc.AddWorkbookPart()
        wbPart.Workbook = New Workbook()
        wbPart.AddNewPart(Of WorkbookStylesPart)().Stylesheet = CreateStylesheet()
        wbPart.AddNewPart(Of SharedStringTablePart)().SharedStringTable = New SharedStringTable()
        wsPart = wbPart.AddNewPart(Of WorksheetPart)()
        wsPart.Worksheet = New Worksheet()
        ' Excel allows at most 31 characters in a sheet name.
        wbPart.Workbook.AppendChild(New Sheets(New Sheet With {.Id = wbPart.GetIdOfPart(wsPart), .SheetId = 1UI, .Name = Left(sheetName, 31)}))
        Return doc
    End Function

    ''' <summary>
    ''' Cell formats: 0 plain, StyleWrap, StyleBold, StyleLink.
    ''' </summary>
    Private Shared Function CreateStylesheet() As Stylesheet
        Dim fonts As New Fonts(
            New Font(New FontSize With {.Val = 11}, New FontName With {.Val = "Calibri"}),
            New Font(New Bold(), New FontSize With {.Val = 11}, New FontName With {.Val = "Calibri"}),
            New Font(New Underline(), New FontSize With {.Val = 11}, New Color With {.Rgb = "FF0000FF"}, New FontName With {.Val = "Calibri"}))
        Dim fills As New Fills(New Fill(New PatternFill With {.PatternType = PatternValues.None}),
                               New Fill(New PatternFill With {.PatternType = PatternValues.Gray125}))
        Dim borders As New Borders(New Border(New LeftBorder(), New RightBorder(), New TopBorder(), New BottomBorder(), New DiagonalBorder()))
        Dim wrap As Func(Of Alignment) = Function() New Alignment With {.WrapText = True, .Vertical = VerticalAlignmentValues.Top}
        Dim formats As New CellFormats(
            New CellFormat With {.FontId = 0UI, .FillId = 0UI, .BorderId = 0UI},
            New CellFormat(wrap()) With {.FontId = 0UI, .FillId = 0UI, .BorderId = 0UI, .ApplyAlignment = True},
            New CellFormat With {.FontId = 1UI, .FillId = 0UI, .BorderId = 0UI, .ApplyFont = True},
            New CellFormat(wrap()) With {.FontId = 2UI, .FillId = 0UI, .BorderId = 0UI, .ApplyFont = True, .ApplyAlignment = True})
        Return New Stylesheet(fonts, fills, borders, formats)
    End Function

    ''' <summary>
    ''' The letters of a column: 1 gives "A", 27 "AA".
    ''' </summary>
    Friend Shared Function ColumnName(col As Integer) As String
        Dim s As String = ""
        While col > 0
            s = Chr(65 + (col - 1) Mod 26) & s
            col = (col - 1) \ 26
        End While
        Return s
    End Function

    ''' <summary>
    ''' Sets the reference of each cell of a row (column by position) and takes out the Run
    ''' elements the header builders append, which a row may not hold; their cells are bold already.
    ''' </summary>
    Friend Shared Sub SetReferences(row As Row, rowIndex As Integer)
        row.RemoveAllChildren(Of Run)()
        row.RowIndex = CUInt(rowIndex)
        Dim col As Integer = 0
        For Each c As Cell In row.Elements(Of Cell)()
            col += 1
            c.CellReference = ColumnName(col) & rowIndex
        Next
    End Sub
End Class
