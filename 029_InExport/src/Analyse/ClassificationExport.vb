' Exports a list of classification entries as an xlsx sheet with four fixed columns. Start obtains
' the target path and passes the list to CreateFile. CreateFile puts a header row from
' AddColumnHeader and one row per entry from InsertRow into one SheetData and hands it to
' AnalyseExport.CreateExcelFile under the sheet name "Classication". Unlike the other analyse
' exports, the header here does not depend on the data, so an empty list still yields a sheet with
' just the header row.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Collections.Generic
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports VelneZa.DatabaseHelper
Imports LngSelect

Namespace Analyse
Public Class ClassificationExport
    Private excelAppOld As Object

#Region "Krams"

    ''' <summary>
    ''' Startmethod zur Excel Export
    ''' </summary>
    Public Sub Start(lst As List(Of IxsaLix.Types.Analyse.ClassificationExport), ByRef errMsg As String)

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
                ' Creates a SpreadsheetDocument with a single SheetData .
                CreateFile(path, lst)
            End If
        End If

        ' errMsg is only read in this class, never assigned, so the box shows whatever text the
        ' caller passed in.
        If errMsg <> "" Then
            MsgBox(errMsg, , "Excel Export failed")
        End If
    End Sub

    ''' <summary>
    ''' Creates the file.
    ''' </summary>
    ''' <param name="filepath">The filepath.</param>
    ''' <param name="lst">The LST.</param>
    Private Sub CreateFile(filepath As String, lst As List(Of IxsaLix.Types.Analyse.ClassificationExport))
        Dim sheetdata As New SheetData()

        Dim sdeA As New AnalyseExport()
        sheetdata.Append(AddColumnHeader(lst))

        InsertRow(lst, sheetdata)
        ' lst.Count is the number of entries and leaves out the header row.
        sdeA.CreateExcelFile(filepath, sheetdata, lst.Count, "Classication")

    End Sub


    ''' <summary>
    ''' Adds the column header.
    ''' </summary>
    ''' <param name="lst">The LST.</param>
    Private Function AddColumnHeader(lst As List(Of IxsaLix.Types.Analyse.ClassificationExport)) As Row
        Dim eccV As New EditCellValues
        Dim clmCount As Integer = 2

        Dim newRow As New Row

        ' Only the first heading is a literal; the other three are looked up by number through
        ' LocalisationDb, so their text follows the selected language.
        newRow.Append(eccV.CreateNumericOrTextCell("IPC / CPC", 1, True))
        newRow.Append(eccV.CreateNumericOrTextCell(LocalisationDb.GetLng(65), 2, True))
        newRow.Append(eccV.CreateNumericOrTextCell(LocalisationDb.GetLng(1050), 3, True))
        newRow.Append(eccV.CreateNumericOrTextCell(LocalisationDb.GetLng(2654), 4, True)) ' # Treffer Applicant

        Return newRow
    End Function

#End Region

    ''' <summary>
    ''' Inserts the row.
    ''' </summary>
    ''' <param name="lst">The LST.</param>
    ''' <param name="sheetData">The sheet data.</param>
    Private Sub InsertRow(lst As List(Of IxsaLix.Types.Analyse.ClassificationExport), ByRef sheetData As SheetData)
        Dim eccV As New EditCellValues

        For Each el As IxsaLix.Types.Analyse.ClassificationExport In lst


            Dim newRow As New Row

            ' Each entry fills columns 1 to 4 in the same order as the headers: Cls, Dsc, Cnt,
            ' then TotalCnt.
            newRow.Append(eccV.CreateNumericOrTextCell(el.Cls, 1, False))
            newRow.Append(eccV.CreateNumericOrTextCell(el.Dsc, 2, False))
            newRow.Append(eccV.CreateNumericOrTextCell(el.Cnt, 3, False))
            newRow.Append(eccV.CreateNumericOrTextCell(el.TotalCnt, 4, False))

            sheetData.Append(newRow)
        Next
    End Sub

End Class
End Namespace
