' Builds the header row and the data rows of an Open XML spreadsheet export from a DataTable of
' result records. AddColumnHeaders must run first. It picks the columns that the ShowColumn flags
' allow and gives each a fixed slot number. It then records the header texts in slot order in
' m_columnNameList, along with the positions of additional fields, the legal status column and the
' PDF link column. CreateContentRow then walks that same list once per data row and calls
' InsertRow for each name, which reads the matching DataRow field and formats it by column kind.
' The header texts therefore double as DataRow column names, except Opposition, which is computed
' from DocNo and Published.
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports VelneZa

''' <summary>
''' One instance carries the column layout from the header call to the row calls, so the same
''' instance must be used for both.
''' </summary>
Public Class CreateRowsAndHeader

    Private imgInsrtFaild As Boolean = False
    ''' <summary>
    ''' Header texts in final column order, appended by AddColumnHeaders. CreateContentRow iterates
    ''' this list, so each entry other than Opposition must also be a column name of the DataRow
    ''' passed in.
    ''' </summary>
    Private m_columnNameList As New List(Of String)
    ''' <summary>
    ''' Running 1-based position of the cell being built in the current data row. It is reset per
    ''' row and bumped for every non-empty name, so the k-th list entry gets position k.
    ''' </summary>
    Private m_colIdx As Integer = 0
    ''' <summary>
    ''' Number of additional-field columns handled so far. AddColumnHeaders resets it, and a zero
    ''' value there triggers the one-time offset calculation.
    ''' </summary>
    Private addFldCnt As Integer
    ''' <summary>
    ''' Maps an additional field Id to its column position. It is filled while building headers and
    ''' read by InsertRow, whose lookup fails for an Id never registered here.
    ''' </summary>
    Private addFldPos As New Dictionary(Of Long, Long)

    ''' <summary>
    ''' 1-based position of Legal Status in m_columnNameList once headers are built; it stays at the
    ''' Integer default of 0 if that column is not shown.
    ''' </summary>
    Public LegalStatePos As Integer
    ''' <summary>
    ''' 1-based position of PDF-Link in m_columnNameList once headers are built, or 0 if that column
    ''' is not shown.
    ''' </summary>
    Public pdfLinkPos As Integer = 0

    ''' <summary>
    ''' Builds one data row from dr at rowIndex, with one cell per header name in m_columnNameList
    ''' order, so it yields an empty row if AddColumnHeaders has not run. Any exception ends the
    ''' loop silently and returns the row with the cells appended so far.
    ''' </summary>
    Public Function CreateContentRow(ByVal resList As ResultListData, ByVal dr As DataRow, ByVal rowIndex As Integer, ByVal docNoIsLink As Boolean, ByVal addFldLst As List(Of AdditionalField), ByVal shareStringTable As SharedStringTablePart, ByVal hyp As Boolean)
        Dim row As New DocumentFormat.OpenXml.Spreadsheet.Row()
        row.RowIndex = CUInt(rowIndex)
        ' Tall fixed-height rows are used while the image column is shown; with it hidden the
        ' height drops to 25.
        row.Height = 100
        row.CustomHeight = True
        If ShowColumn.showCol.ImgCol = False Then
            row.Height = 25
        End If
        ' Restart the position counter so this row's cells are numbered from 1 again.
        m_colIdx = 0
        Try
            For Each ColumnName In m_columnNameList
                row.Append(InsertRow(resList, ColumnName, dr, addFldLst, shareStringTable, hyp))
            Next
        Catch ex As Exception

        End Try
        Return row
    End Function
    ''' <summary>
    ''' Returns a styled cell for one column of dr, with the format chosen by the column name. On
    ''' failure the error is reported, a message box shows the failing value, and the cell is
    ''' returned as it stands, usually the empty default without a style index.
    ''' </summary>
    Public Function InsertRow(ByVal resList As ResultListData, ByRef columnName As String, ByRef dr As DataRow, ByVal addFldLst As List(Of AdditionalField), ByVal shareStringTable As SharedStringTablePart, ByVal hyp As Boolean) As Cell
        Dim cellVal As New EditCellValues()

        Dim docType As String = ""

        Dim oppoDate As String = ""

        Dim cell As New Cell()
        ' This default is what comes back for empty names and for failures before a branch assigns
        ' its own cell.
        cell.DataType = CellValues.String

        Try

            If columnName Is Nothing Or columnName Is DBNull.Value Then
                columnName = ""
            End If

            ' Empty names leave m_colIdx unchanged and return the default cell with only the style
            ' set.
            If columnName <> "" Then
                m_colIdx = m_colIdx + 1
                If columnName = "DocNo" Then

                    ' Document numbers go into the shared string table and always use position 1,
                    ' matching their fixed header slot 1.
                    cell = cellVal.CreateShareTextCell(dr(columnName).ToString(), 1, shareStringTable, hyp)

                ElseIf columnName = "Images" Then

                    ' Only an empty text placeholder is written for the image column.
                    cell = cellVal.CreateTextCell("", m_colIdx, False)
                    If imgInsrtFaild Then
                        cellVal.CreateTextCell("failed to export Image", 2, False)
                    End If

                ElseIf columnName = "Opposition" Then
                    ' Opposition has no DataRow column of its own; it is derived from the document
                    ' number and the Published date. With DocNo "AB 123 C1", docType becomes "AB"
                    ' and GetKD returns "C1". A DocNo of one character or less after trimming
                    ' leaves both empty.
                    If dr("DocNo").ToString().Trim().Length > 1 Then
                        docType = dr("DocNo").ToString().Trim().Substring(0, 2)
                        oppoDate = GetKD(dr("DocNo").ToString())

                    End If

                    ' CDate throws on a null or non-date Published value, which lands in the catch
                    ' below.
                    Dim d As DateTime = CDate(dr("Published"))

                    ' The helper's string result is run through GetDateString like the other date
                    ' columns.
                    Dim oppositionDate As String = ExportData.GetOppositionDate(d, docType, oppoDate)
                    cell = cellVal.CreateTextCell(cellVal.GetDateString(oppositionDate), m_colIdx, False)
                ElseIf columnName = "Filed" Then
                    ' Date columns pass d.Date.ToString() to GetDateString. That string is
                    ' culture-formatted and carries a midnight time part.
                    Dim d As DateTime = CDate(dr(columnName))
                    cell = cellVal.CreateTextCell(cellVal.GetDateString(d.Date.ToString().Trim()), m_colIdx, False)
                ElseIf columnName = "Date of grant" Then
                    Dim d As DateTime = CDate(dr(columnName))
                    ' Grant dates in 1990 or earlier are shown as "-". For example, a stored
                    ' 1900-01-01 gives "-", while 2005-03-10 is formatted as a date.
                    If d.Year > 1990 Then
                        cell = cellVal.CreateTextCell(cellVal.GetDateString(d.Date.ToString().Trim()), m_colIdx, False)
                    Else
                        cell = cellVal.CreateTextCell("-", m_colIdx, False)
                    End If

                ElseIf columnName = "Priority" Then
                    Dim d As DateTime = CDate(dr(columnName))
                    cell = cellVal.CreateTextCell(cellVal.GetDateString(d.Date.ToString().Trim()), m_colIdx, False)
                ElseIf columnName = "Published" Then
                    Dim d As DateTime = CDate(dr(columnName))
                    cell = cellVal.CreateTextCell(cellVal.GetDateString(d.Date.ToString().Trim()), m_colIdx, False)
                ElseIf (columnName = "Legal Status") And hyp Then
                    cell = cellVal.CreateShareTextCell(dr(columnName).ToString(), m_colIdx, shareStringTable, hyp)
                ElseIf columnName = "PDF-Link" Then
                    ' The PDF link cell holds a single space; its position is available through
                    ' pdfLinkPos.
                    cell = cellVal.CreateTextCell(" ", m_colIdx, False)
                ElseIf columnName = "FamId" Then
                    cell = cellVal.CreateNumericOrTextCell(dr(columnName).ToString(), m_colIdx, False)
                ElseIf cellVal.AddFldSelected(columnName, addFldLst) Then ' check if additional fields are selected
                    ' Additional fields are placed at the position AddColumnHeaders recorded for
                    ' their Id, not at m_colIdx. An Id missing from addFldPos throws and is
                    ' handled by the catch.
                    Dim actAddFld As AdditionalField = cellVal.GetAddFld(columnName.ToString(), addFldLst)
                    cell = cellVal.CreateTextCell(dr(columnName).ToString(), CInt(addFldPos(actAddFld.Id)), False)
                    addFldCnt = addFldCnt + 1
                Else
                    ' All remaining columns, such as Title, Applicant or the comment columns, are
                    ' written as plain text at the running position.
                    cell = cellVal.CreateTextCell(dr(columnName).ToString(), m_colIdx, False)
                End If

            End If

            ' Every cell that gets this far, including the empty-name default, receives style
            ' index 1.
            cell.StyleIndex = 1

        Catch ex As Exception
            ' The message includes the value of the failing column when dr has such a column. It
            ' appears once per failed cell, so one bad column can raise a dialog on every row.
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message & Environment.NewLine & "Document: " & If(dr.Table.Columns.Contains(columnName), dr(columnName).ToString(), ""))
        End Try
        Return cell
    End Function
    ''' <summary>
    ''' Returns the third space-separated token of a document number, trimmed, or an empty string
    ''' when there are fewer than three tokens. Splitting on single spaces means a doubled space
    ''' yields an empty token, so "AB  123 C1" returns "123".
    ''' </summary>
    Private Function GetKD(patNo As String) As String

        Dim patnoArr As String() = patNo.Split(New Char() {" "c})

        If patnoArr.Length > 2 Then
            Return patnoArr(2).Trim()
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Builds the header row from dt's columns and the ShowColumn flags, and records the layout
    ''' that CreateContentRow and InsertRow later rely on. Each shown column is keyed by a slot
    ''' number. After the scan, cells are emitted in ascending slot order, so unused slots vanish
    ''' and the final positions are dense.
    ''' </summary>
    Public Function AddColumnHeaders(dt As DataTable, ByVal addFldLst As List(Of AdditionalField)) As Row

        ' Counts every non-empty column of dt seen so far, shown or not; it feeds the
        ' additional-field positions.
        Dim idx As Integer
        ' Offset for additional fields. It is computed for the first one only and reused for the
        ' rest.
        Dim i As Integer

        Dim cellVal As New EditCellValues()

        Dim cellText As New Cell()
        ' Slot number to header cell; the first cell to claim a slot keeps it.
        Dim colList As Dictionary(Of Integer, Cell)

        idx = 0

        Dim row As New Row

        colList = New Dictionary(Of Integer, Cell)
        addFldCnt = 0

        For Each column In dt.Columns
            If column.ColumnName <> "" Then
                ' The document number always takes slot 1. Opposition is added at slot 8 here when
                ' its flag is on, so it only appears if dt has a DocNo column.
                If column.ColumnName = "DocNo" Then
                    cellText = cellVal.CreateTextCell(column.ColumnName, 1, True)
                    colList.Add(1, cellText)
                    If ShowColumn.showCol.OppCol Then
                        Dim colIdx = 8
                        cellText = cellVal.CreateTextCell("Opposition", colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If

                ElseIf column.ColumnName = "Images" Then
                    ' Each known column below follows the same pattern: it takes a fixed slot if
                    ' its ShowColumn flag is set, and nothing otherwise. Slots 2 to 21 each belong
                    ' to exactly one column.
                    If ShowColumn.showCol.ImgCol Then
                        cellText = cellVal.CreateTextCell(column.ColumnName, 2, True)
                        If Not colList.ContainsKey(2) Then
                            colList.Add(2, cellText)
                        End If
                    End If

                ElseIf column.ColumnName = "Title" Then
                    If ShowColumn.showCol.TitleCol Then
                        Dim colIdx = 3
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(3) Then
                            colList.Add(3, cellText)
                        End If
                    End If

                ElseIf column.ColumnName = "Abstract" Then
                    If ShowColumn.showCol.AbstCol Then
                        Dim colIdx = 4
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If

                ElseIf column.ColumnName = "Filed" Then
                    If ShowColumn.showCol.FiledCol Then
                        Dim colIdx = 5
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If

                ElseIf column.ColumnName = "Application number/date" Then
                    If ShowColumn.showCol.AppYearNumber Then
                        Dim colIdx = 6
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If


                ElseIf column.ColumnName = "Published" Then
                    If ShowColumn.showCol.PubCol Then
                        Dim colIdx = 7
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If
                ElseIf column.ColumnName = "Date of grant" Then
                    If ShowColumn.showCol.Granted Then
                        Dim colIdx = 9
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If

                ElseIf column.ColumnName = "Applicant" Then
                    If ShowColumn.showCol.AppCol Then
                        Dim colIdx = 10
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If
                ElseIf column.ColumnName = "Inventor" Then
                    If ShowColumn.showCol.InvCol Then
                        Dim colIdx = 11
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If
                ElseIf column.ColumnName = "Legal Status" Then
                    If ShowColumn.showCol.LegalStatCol Then
                        Dim colIdx = 12
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If

                ElseIf column.ColumnName = "IPC" Then
                    If ShowColumn.showCol.IpcCol Then
                        Dim colIdx = 13
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If
                ElseIf column.ColumnName = "CPC" Then
                    If ShowColumn.showCol.CpcCol Then
                        Dim colIdx = 14
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If

                ElseIf column.ColumnName = "Segment" Then
                    If ShowColumn.showCol.SgtCol Then
                        Dim colIdx = 15
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If

                ElseIf column.ColumnName.ToString().ToLower() = "priority doc." Then
                    If ShowColumn.showCol.Prio Then
                        Dim colIdx = 16
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If
                ElseIf column.ColumnName = "Priority" Then
                    If ShowColumn.showCol.PrioDate Then
                        Dim colIdx = 17
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If

                ElseIf column.ColumnName = "Citation" Then
                    If ShowColumn.showCol.Citation Then
                        Dim colIdx = 18
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If
                ElseIf column.ColumnName = "PDF-Link" Then
                    If ShowColumn.showCol.PdfDocLink Then
                        Dim colIdx = 19
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(pdfLinkPos) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If
                ElseIf column.ColumnName = "FamId" Then
                    If ShowColumn.showCol.FamIdCol Then
                        Dim colIdx = 20
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If
                ElseIf column.ColumnName = "Patent Family" Then
                    If ShowColumn.showCol.FamCol Then
                        Dim colIdx = 21
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If
                ElseIf column.ColumnName = "corp. Abstract" Then
                    ' The three corporate abstract columns share one flag and take slots 22 to 24.
                    ' This pushes the comment columns below from 22–25 to 25–28.
                    If ShowColumn.showCol.CorpAbstCol Then
                        Dim colIdx = 22
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If
                ElseIf column.ColumnName = "corp. Abstract Author" Then
                    If ShowColumn.showCol.CorpAbstCol Then
                        Dim colIdx = 23
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If
                ElseIf column.ColumnName = "corp. Abstract Date" Then
                    If ShowColumn.showCol.CorpAbstCol Then
                        Dim colIdx = 24
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If
                ElseIf column.ColumnName = "last Document Comment" Then
                    ' The document, family and value comment groups each use the same four slots,
                    ' 22–25 or 25–28 depending on the corporate abstract flag. When several groups
                    ' are shown, whichever column reaches a slot first in dt's column order keeps
                    ' it, and the others get no header.
                    If ShowColumn.showCol.CmtDocCol Then
                        Dim colIdx As Integer
                        If (ShowColumn.showCol.CorpAbstCol) Then
                            colIdx = 25
                        Else
                            colIdx = 22
                        End If
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If
                ElseIf column.ColumnName = "last Document Comment Status" Then
                    If ShowColumn.showCol.CmtDocCol Then
                        Dim colIdx As Integer
                        If (ShowColumn.showCol.CorpAbstCol) Then
                            colIdx = 26
                        Else
                            colIdx = 23
                        End If
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If
                ElseIf column.ColumnName = "Document Comment Author" Then
                    If ShowColumn.showCol.CmtDocCol Then
                        Dim colIdx As Integer
                        If (ShowColumn.showCol.CorpAbstCol) Then
                            colIdx = 27
                        Else
                            colIdx = 24
                        End If
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If
                ElseIf column.ColumnName = "Document Comment Date" Then
                    If ShowColumn.showCol.CmtDocCol Then
                        Dim colIdx As Integer
                        If (ShowColumn.showCol.CorpAbstCol) Then
                            colIdx = 28
                        Else
                            colIdx = 25
                        End If
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If
                ElseIf column.ColumnName = "last Family Comment" Then
                    If ShowColumn.showCol.CmtFamCol Then
                        Dim colIdx As Integer
                        If (ShowColumn.showCol.CorpAbstCol) Then
                            colIdx = 25
                        Else
                            colIdx = 22
                        End If
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If
                ElseIf column.ColumnName = "last Family Comment Status" Then
                    If ShowColumn.showCol.CmtFamCol Then
                        Dim colIdx As Integer
                        If (ShowColumn.showCol.CorpAbstCol) Then
                            colIdx = 26
                        Else
                            colIdx = 23
                        End If
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If
                ElseIf column.ColumnName = "Family Comment Author" Then
                    If ShowColumn.showCol.CmtFamCol Then
                        Dim colIdx As Integer
                        If (ShowColumn.showCol.CorpAbstCol) Then
                            colIdx = 27
                        Else
                            colIdx = 24
                        End If
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If
                ElseIf column.ColumnName = "Family Comment Date" Then
                    If ShowColumn.showCol.CmtFamCol Then
                        Dim colIdx As Integer
                        If (ShowColumn.showCol.CorpAbstCol) Then
                            colIdx = 28
                        Else
                            colIdx = 25
                        End If
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If
                ElseIf column.ColumnName = "highest value Comment" Then
                    If ShowColumn.showCol.CmtValCol Then
                        Dim colIdx As Integer
                        If (ShowColumn.showCol.CorpAbstCol) Then
                            colIdx = 25
                        Else
                            colIdx = 22
                        End If
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If
                ElseIf column.ColumnName = "highest value Comment Status" Then
                    If ShowColumn.showCol.CmtValCol Then
                        Dim colIdx As Integer
                        If (ShowColumn.showCol.CorpAbstCol) Then
                            colIdx = 26
                        Else
                            colIdx = 23
                        End If
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If
                ElseIf column.ColumnName = "value Comment Author" Then
                    If ShowColumn.showCol.CmtValCol Then
                        Dim colIdx As Integer
                        If (ShowColumn.showCol.CorpAbstCol) Then
                            colIdx = 27
                        Else
                            colIdx = 24
                        End If
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If
                ElseIf column.ColumnName = "value Comment Date" Then
                    If ShowColumn.showCol.CmtValCol Then
                        Dim colIdx As Integer
                        If (ShowColumn.showCol.CorpAbstCol) Then
                            colIdx = 28
                        Else
                            colIdx = 25
                        End If
                        cellText = cellVal.CreateTextCell(column.ColumnName, colIdx, True)
                        If Not colList.ContainsKey(colIdx) Then
                            colList.Add(colIdx, cellText)
                        End If
                    End If
                ElseIf addFldLst IsNot Nothing AndAlso cellVal.AddFldSelected(column.ColumnName, addFldLst) Then
                    If addFldCnt = 0 Then
                        ' For the first additional field, room is reserved after the fixed block:
                        ' 3 for corporate abstracts and 4 for each shown comment group. For
                        ' example, corporate abstracts plus one comment group gives i = 7.
                        If (ShowColumn.showCol.CorpAbstCol) Then i += 3
                        If (ShowColumn.showCol.CmtDocCol) Then i += 4
                        If (ShowColumn.showCol.CmtFamCol) Then i += 4
                        If (ShowColumn.showCol.CmtValCol) Then i += 4
                    End If
                    ' The position is idx + 4 + i. With the field as the 20th non-empty column
                    ' (idx 19) and i = 7, it lands at 30. Dictionary.Add throws if the same Id is
                    ' registered twice.
                    addFldPos.Add(cellVal.GetAddFld(column.ColumnName, addFldLst).Id, idx + 4 + i)
                    Dim actAddFld As AdditionalField = cellVal.GetAddFld(column.ColumnName, addFldLst)
                    cellText = cellVal.CreateTextCell(column.ColumnName, CInt(addFldPos(actAddFld.Id)), True)
                    If Not colList.ContainsKey(CInt(addFldPos(actAddFld.Id))) Then
                        colList.Add(CInt(addFldPos(actAddFld.Id)), cellText)
                    End If
                    addFldCnt = addFldCnt + 1
                End If
                ' This advances for every non-empty column, including hidden and unknown ones, so
                ' additional-field positions depend on dt's full column order.
                idx = idx + 1
            End If
        Next
        ' Sort the slot numbers so headers come out left to right by slot.
        Dim keys As List(Of Integer) = colList.Keys.ToList
        keys.Sort()
        For Each key As Integer In keys
            ' The inner scan finds the cell whose key equals the current slot; exactly one matches
            ' each time.
            For Each keyCell As Integer In colList.Keys
                If key.Equals(keyCell) Then
                    ' Recording the header text here fixes the column order that every later
                    ' CreateContentRow call follows.
                    m_columnNameList.Add(colList(keyCell).CellValue.InnerText)
                    row.Append(colList(keyCell))
                    If colList(keyCell).CellValue.InnerText = "Legal Status" Then
                        ' The count right after the Add is the 1-based dense position. With slots
                        ' 1, 3, 7 and 12 present, Legal Status at slot 12 gets 4.
                        LegalStatePos = m_columnNameList.Count
                    End If

                    If colList(keyCell).CellValue.InnerText = "PDF-Link" Then
                        pdfLinkPos = m_columnNameList.Count
                    End If
                End If
            Next
        Next

        Return row
    End Function


End Class
