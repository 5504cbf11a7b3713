' Writes the data behind a chart into an xlsx sheet, with one row per series and one column per
' x-axis custom label of the first chart area. Start gets the target path and calls
' CreateExcelFile, which stacks a header row from AddColumnHeader and the series rows from
' InsertRows into one SheetData for AnalyseExport.CreateExcelFile under the sheet name "Chart".
' When isCummulated is False, the header and every row each get one extra trailing column: "All"
' above and the series total below. Both methods must receive the same flag.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.DataVisualization.Charting
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports VelneZa.DatabaseHelper
Imports LngSelect
Namespace Analyse
Public Class ChartExport

    Private excelAppOld As Object

#Region "Krams"

    ''' <summary>
    ''' Startmethod zur Excel Export
    ''' </summary>
    Public Sub Start(chrt As Chart, ByRef errMsg As String, isCummulated As Boolean)
        Dim path As String = ""
        path = ExcelExportCommon.GetFilePath()

        If path <> "" Then
            Dim existingFile As Integer = 0

            If existingFile = -1 Then
                Exit Sub
            Else
                If path.EndsWith(".xlsx") = False Then
                    path = path + ".xlsx"
                End If
                Me.CreateExcelFile(path, chrt, isCummulated)
            End If
        End If

        If errMsg <> "" Then
            MsgBox(errMsg, , "Excel Export failed")
        End If
    End Sub

    ''' <summary>
    ''' Creates the excel file.
    ''' </summary>
    ''' <param name="filepath">The filepath.</param>
    ''' <param name="chrt">The CHRT.</param>
    Public Sub CreateExcelFile(filepath As String, chrt As Chart, isCummulated As Boolean)
        Dim sdeA As New AnalyseExport()
        Dim sheetdata As New SheetData()

        sheetdata.Append(AddColumnHeader(chrt, isCummulated))

        InsertRows(chrt, isCummulated, sheetdata)
        ' The label count of the first chart area is passed along with the sheet data.
        sdeA.CreateExcelFile(filepath, sheetdata, chrt.ChartAreas(0).AxisX.CustomLabels.Count, "Chart")

    End Sub

    ''' <summary>
    ''' Adds the column header.
    ''' </summary>
    Private Function AddColumnHeader(chrt As Chart, isCummulated As Boolean) As Row
        Dim eccV As New EditCellValues
        Dim clmCount As Integer = 2

        Dim newRow As New Row

        newRow.Append(eccV.CreateNumericOrTextCell("", 1, False))

        ' Label order sets column order; a series row lines up with these headers only when its
        ' points have the same count and order.
        For Each el As CustomLabel In chrt.ChartAreas(0).AxisX.CustomLabels
            newRow.Append(eccV.CreateNumericOrTextCell(el.Text, clmCount, True))
            clmCount = clmCount + 1
        Next
        If isCummulated = False Then
            newRow.Append(eccV.CreateNumericOrTextCell("All", clmCount, True))
        End If

        Return newRow
    End Function

#End Region

    ''' <summary>
    ''' Inserts the rows.
    ''' </summary>
    ''' <param name="chrt">The CHRT.</param>
    ''' <param name="isCummulated">if set to <c>true</c> [is cummulated].</param>
    ''' <param name="Sheetdata">The sheetdata.</param>
    Private Sub InsertRows(chrt As Chart, isCummulated As Boolean, ByRef Sheetdata As SheetData)
        Dim eccV As New EditCellValues
        Dim clmCount As Integer = 2
        Dim rowCount As Integer = 2

        For Each el As Series In chrt.Series
            Dim newRow As New Row

            newRow.Append(eccV.CreateNumericOrTextCell(el.Name, 1, False))

            clmCount = 2

            ' sum is Double, so each point value is added as it is, without rounding.
            Dim sum As Double = 0
            For Each p As DataPoint In el.Points
                ' Only the first Y value of each point is written; points 2, 3 and 5 go to columns
                ' 2 to 4 and, when not cumulated, 10 goes to column 5.
                newRow.Append(eccV.CreateNumericOrTextCell(p.YValues(0), clmCount, False))
                clmCount = clmCount + 1
                sum = sum + p.YValues(0)
            Next
            If isCummulated = False Then
                ' clmCount already points one past the last point, so the total lands under the
                ' "All" header when the point count equals the label count.
                newRow.Append(eccV.CreateNumericOrTextCell(sum, clmCount, False))
            End If
            Sheetdata.Append(newRow)

            rowCount = rowCount + 1
        Next
    End Sub

End Class
End Namespace
