' Turns an XML result string of per-entry yearly counts into an xlsx sheet with one row per entry
' and one column per year. Start parses the string into AnalyseEntry objects through ReadResStr,
' asks ExcelExportCommon for a target path, and hands the list to CreateExcel. CreateExcel builds
' one SheetData from a header row (AddColumnHeader) followed by the data rows (InsertRows) and
' passes it to AnalyseExport.CreateExcelFile under the sheet name "Applicant". Column 1 holds the
' entry name, and columns from 2 on follow the order of each entry's Years list.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Collections.Generic
Imports System.Xml
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports VelneZa.DatabaseHelper
Imports LngSelect


Namespace Analyse
Public Class ApplicantExport

    Private excelAppOld As Object

#Region "Krams"

    ''' <summary>
    ''' Startmethod zur Excel Export
    ''' </summary>
    Public Sub Start(resStr As String, ByRef errMsg As String)

        Dim path As String = ""
        Dim resultLst As New List(Of IxsaLix.Types.Analyse.AnalyseEntry)

        ReadResStr(resStr, resultLst)
        path = ExcelExportCommon.GetFilePath()

        ' An empty path skips file creation, but the message check below still runs.
        If path <> "" Then
            Dim existingFile As Integer = 0

            If existingFile = -1 Then
                Exit Sub
            Else
                ' The check is case-sensitive, so "report.xlsx" stays as it is while "report.XLSX"
                ' becomes "report.XLSX.xlsx".
                If path.EndsWith(".xlsx") = False Then
                    path = path + ".xlsx"
                End If
                ' Creates a SpreadsheetDocument with a single SheetData .
                CreateExcel(path, resultLst)
            End If
        End If

        If errMsg <> "" Then
            MsgBox(errMsg, , "Excel Export failed")
        End If
    End Sub

    ''' <summary>
    ''' Liest den übergebenen String aus und trennt die Zeilen
    ''' </summary>
    Private Sub ReadResStr(resStr As String, ByRef lst As List(Of IxsaLix.Types.Analyse.AnalyseEntry))

        Dim rowcount As Integer = 0
        Dim rowNode As Xml.XmlNode
        Dim rowNodes As Xml.XmlNode

        Dim xmlDoc As New Xml.XmlDocument()
        ' LoadXml throws on malformed input before any entry is built.
        xmlDoc.LoadXml(resStr)

        'Ausgabe auf rownumber setzen
        Dim xmlEl As Xml.XmlElement = xmlDoc.SelectSingleNode("RN")
        Dim item As IxsaLix.Types.Analyse.AnalyseEntry
        Dim year As IxsaLix.Types.Analyse.AnalyseEntry.YearEntry

        ' Each child of the RN element becomes one entry, and each of its children supplies one
        ' year; within such a row the child nodes are read by position: 0 name, 1 id, 2 year, 3
        ' count.
        For Each rowNodes In xmlEl
            item = New IxsaLix.Types.Analyse.AnalyseEntry
            For Each rowNode In rowNodes
                year = New IxsaLix.Types.Analyse.AnalyseEntry.YearEntry

                year.Year = CLng(rowNode.ChildNodes(2).InnerText)
                year.Count = CLng(rowNode.ChildNodes(3).InnerText)

                item.Years.Add(year)
                ' Name and Id are reassigned for every row, so the entry keeps the values from its
                ' last row.
                item.Name = rowNode.ChildNodes(0).InnerText
                item.Id = CLng(rowNode.ChildNodes(1).InnerText)

            Next rowNode
            lst.Add(item)

        Next rowNodes

    End Sub

    ''' <summary>
    ''' Erzeugt die Excel Datei auf Basis der übergebenen Liste
    ''' </summary>
    Private Sub CreateExcel(filepath As String, lst As List(Of IxsaLix.Types.Analyse.AnalyseEntry))

        Dim sdeA As New AnalyseExport()
        Dim sheetdata As New SheetData()

        sheetdata.Append(AddColumnHeader(lst))

        InsertRows(lst, sheetdata)
        sdeA.CreateExcelFile(filepath, sheetdata, lst.Count, "Applicant")

    End Sub

    ''' <summary>
    ''' Erzuegt die Spaltenköpfe der xlsx-Datei
    ''' </summary>
    Private Function AddColumnHeader(lst As List(Of IxsaLix.Types.Analyse.AnalyseEntry)) As Row

        Dim eccV As New EditCellValues
        Dim colm As Integer = 2

        Dim newRow As New Row

        newRow.Append(eccV.CreateNumericOrTextCell("", 1, False))

        ' Headers come only from the first entry's years. The list therefore needs at least one
        ' entry, and every entry should list the same years in the same order for its counts to
        ' line up under them.
        For Each ye As IxsaLix.Types.Analyse.AnalyseEntry.YearEntry In lst.Item(0).Years
            newRow.Append(eccV.CreateNumericOrTextCell(ye.Year, colm, True))
            colm = colm + 1
        Next

        Return newRow
    End Function

#End Region

    ''' <summary>
    ''' Fügt die für die Excel Datei die verschiedenen Zeilen in den übergebenen Excel SheetData ein
    ''' </summary>
    Private Sub InsertRows(lst As List(Of IxsaLix.Types.Analyse.AnalyseEntry), ByRef Sheetdata As SheetData)
        Dim eccV As New EditCellValues
        Dim clmCount As Integer = 2
        Dim rowCount As Integer = 2

        For Each el As IxsaLix.Types.Analyse.AnalyseEntry In lst
            Dim newRow As New Row

            newRow.Append(eccV.CreateNumericOrTextCell(el.Name, 1, False))

            ' Reset for each entry so that its counts start again at column 2; with three years
            ' they fill columns 2, 3 and 4.
            clmCount = 2

            For Each ye As IxsaLix.Types.Analyse.AnalyseEntry.YearEntry In el.Years
                newRow.Append(eccV.CreateNumericOrTextCell(ye.Count, clmCount, False))
                clmCount = clmCount + 1
            Next

            Sheetdata.Append(newRow)
            rowCount = rowCount + 1
        Next
    End Sub


End Class
End Namespace
