Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

''' <summary>
''' Writes the rows an analysis export built (Analyse.ApplicantExport, ClassificationExport,
''' ChartExport) as the one sheet of a new workbook.
''' </summary>
Public Class AnalyseExport

    ''' <summary>
    ''' entryCnt is the callers' count of entries; the sheet takes its size from sheetData.
    ''' </summary>
    Public Sub CreateExcelFile(filepath As String, sheetData As SheetData, entryCnt As Integer, sheetName As String)
        Dim wsPart As WorksheetPart = Nothing
        Using doc As SpreadsheetDocument = ExcelExportCommon.CreateWorkbook(filepath, sheetName, wsPart)
            Dim rowIndex As Integer = 0
            For Each r As Row In sheetData.Elements(Of Row)()
                rowIndex += 1
                ExcelExportCommon.SetReferences(r, rowIndex)
            Next
            wsPart.Worksheet.AppendChild(sheetData)
        End Using
    End Sub
End Class
