Imports System.Drawing

''' <summary>
''' Operates a RTF document for table display
''' </summary>
Public Class FamilyRTFTable

    Private Const TABLE_WIDTH As Integer = 11000
    Private mShownCols As List(Of Long)
    Private opt As New VelneZa.ServerOptionList(MeGlob.Glob1.ServerOptions, "PatViewColVisibleList")
    Private optLst() As VelneZa.ServerOptionList.SvrOpt = Nothing
    Private familyTooBig As Boolean = False

    ''' <summary>
    ''' Creates RTF table
    ''' </summary>
    ''' <param name="actDocId">Active document ID</param>
    ''' <param name="patLst">The patents</param>
    ''' <param name="sortId">sort criteria</param>
    ''' <param name="order">Sort order</param>
    ''' <returns>RTF table</returns>
    Public Function CreateRTF(ByVal actDocId As Long, ByVal patLst As Dictionary(Of Long, VelneZa.SipPatentMember), ByVal sortId As Integer, ByVal order As Windows.Forms.SortOrder) As String
        Try
            ' Returns an empty string for an empty family or when the active document is not a
            ' member. A Nothing list throws and also ends as an empty string in the Catch.
            If patLst.Count = 0 Or Not patLst.ContainsKey(actDocId) Then
                Return ""
            End If

            ' Loaded before any ColumnVisible call, because every column decision reads this list.
            optLst = opt.GetOptionList
            ' Reset here so a truncated earlier family does not add the "..." marker to this one.
            familyTooBig = False
            Dim rtfDoc As New Common.Data.RTF.Document
            Dim rtfTab As New Common.Data.RTF.Table
            Dim showIcon As Boolean = FamilyHasIcon(patLst)
            Dim actPat As VelneZa.SipPatentMember = patLst(actDocId)

            ' Rebuilt on every call. MakeColumns fills it before the header and body rows read it,
            ' so that order must stay.
            mShownCols = New List(Of Long)
            rtfTab.Align = Common.Data.RTF.Table.Alignment.left
            MakeColumns(rtfTab, actPat.AddFldList)
            AddHeaderRow(rtfTab, actPat.AddFldList, showIcon, sortId, order)
            AddBodyRows(actDocId, rtfDoc, rtfTab, patLst, showIcon, sortId, order)
            Return CreateTableText(rtfDoc, rtfTab, showIcon)
        Catch ex As Exception
            ' Any failure while building yields an empty string rather than a partial table.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Adds all rows to the table
    ''' </summary>
    ''' <param name="actDocId">active doc id</param>
    ''' <param name="rtfDoc">raw rtf document</param>
    ''' <param name="rtfTab">raw rtf table</param>
    ''' <param name="patLst">list ith patents</param>
    ''' <param name="showIcon">Boolean - icon needed</param>
    ''' <param name="sortId">sort id</param>
    ''' <param name="order">sort order</param>
    Private Sub AddBodyRows(ByVal actDocId As Long, ByVal rtfDoc As Common.Data.RTF.Document, ByVal rtfTab As Common.Data.RTF.Table, ByVal patLst As Dictionary(Of Long, VelneZa.SipPatentMember), ByVal showIcon As Boolean, ByVal sortId As Integer, ByVal order As Windows.Forms.SortOrder)
        Dim arr() As VelneZa.SipPatentMember = FamilySorter.Sort(patLst, sortId, order)

        For i As Integer = 0 To arr.Length - 1
            AddBodyRow(actDocId, rtfDoc, rtfTab, arr(i), showIcon)
            ' Rows are added for indexes 0 through 300, so at most 301 members are shown. When more
            ' members remain, the flag makes CreateTableText append a closing "..." line.
            If i = 300 AndAlso i < arr.Length - 1 Then
                familyTooBig = True
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds one row to the table
    ''' </summary>
    ''' <param name="actDocId">active doc id</param>
    ''' <param name="rtfDoc">raw rtf document</param>
    ''' <param name="rtfTab">raw rtf table</param>
    ''' <param name="pat">list ith patents</param>
    ''' <param name="showIcon">Boolean - icon needed</param>
    Private Sub AddBodyRow(ByVal actDocId As Long, ByVal rtfDoc As Common.Data.RTF.Document, ByVal rtfTab As Common.Data.RTF.Table, ByVal pat As VelneZa.SipPatentMember, ByVal showIcon As Boolean)

        Dim row As New Common.Data.RTF.Table.Row
        Dim ico As Image = GetDocStatImage(pat)
        Dim isActPat As Boolean = pat.DocId = actDocId
        Dim cellData As New List(Of Common.Data.RTF.Element)
        Dim cellData2 As New List(Of Common.Data.RTF.Element)

        If VelneZa.User.Login.StartMode = VelneZa.User.InavStartType.Regular Then
            cellData.Add(New Common.Data.RTF.Image(GetMemStatImage(pat)))
        ElseIf VelneZa.User.Login.StartMode = VelneZa.User.InavStartType.TaskProject Then
            ' In task mode the task status icon is shown when the status is known, else the edit icon.
            If VelneZa.Tasks.TaskStatusManager.GetTaskStatus.ContainsKey(pat.TaskStatId) Then
                cellData.Add(New Common.Data.RTF.Image(Common.Imaging.Graphics.ImageFromByte(VelneZa.Tasks.TaskStatusManager.GetTaskStatus(pat.TaskStatId).Icon)))
            ElseIf VelneZa.User.Login.StartMode = VelneZa.User.InavStartType.TaskProject Then
                cellData.Add(New Common.Data.RTF.Image(My.Resources.Edit_16))
            End If
        End If

        cellData.Add(New Common.Data.RTF.Text(" "))

        'Add doc status Icon
        If showIcon Then
            cellData.Add(New Common.Data.RTF.Image(ico))
            cellData.Add(New Common.Data.RTF.Text(" "))
        End If

        ' The colour markers wrap the name and are not counted for column width. The second
        ' argument marks the active member.
        cellData.Add(New Common.Data.RTF.Text("\##clrB1##" & pat.FullName & "\##clrB0##", isActPat))
        row.Cells.Add(New Common.Data.RTF.Table.Cell(cellData.ToArray))

        'Legal State
        If ColumnVisible(Column.LS) Then
            cellData2.Add(New Common.Data.RTF.Image(MeGlob.Glob1.GetLSImage(pat.LegalStatus)))
            If ColumnVisible(Column.PDF) Or ColumnVisible(Column.Lnk) Then
                cellData2.Add(New Common.Data.RTF.Text("     "))
            End If
        End If

        'PDF
        If ColumnVisible(Column.PDF) Then
            cellData2.Add(New Common.Data.RTF.Image(My.Resources.PDF_20))
            If ColumnVisible(Column.Lnk) Then
                cellData2.Add(New Common.Data.RTF.Text("     "))
            End If
        End If

        'Doc Links
        If ColumnVisible(Column.Lnk) Then
            If pat.HasDocLinks Then
                cellData2.Add(New Common.Data.RTF.Image(My.Resources.File_20))
            Else
                cellData2.Add(New Common.Data.RTF.Image(My.Resources.File_Light_20))
            End If
        End If

        If ColumnVisible(Column.LS) Or ColumnVisible(Column.PDF) Or ColumnVisible(Column.Lnk) Then
            row.Cells.Add(New Common.Data.RTF.Table.Cell(cellData2.ToArray))
        End If

        'Application No
        If ColumnVisible(Column.AppNo) Then
            row.Cells.Add(New Common.Data.RTF.Table.Cell(pat.AppNo))
        End If

        'Published
        If ColumnVisible(Column.Pub) Then
            row.Cells.Add(New Common.Data.RTF.Table.Cell(pat.Published.ToString("yyyy-MM-dd")))
        End If

        'Filed
        If ColumnVisible(Column.Filed) Then
            row.Cells.Add(New Common.Data.RTF.Table.Cell(pat.Filed.ToString("yyyy-MM-dd")))
        End If

        'Additional Fields
        For Each fldId As Integer In mShownCols
            ' Only additional field ids are found here. The fixed ids Column.LS, AppNo, Pub and Filed in
            ' mShownCols are handled above.
            If pat.AddFldList.ContainsKey(fldId) Then
                Dim val As String = GetFieldValue(pat.DocId, fldId, pat.AddFldData)
                Dim cellText As New Common.Data.RTF.Text(val)
                row.Cells.Add(New Common.Data.RTF.Table.Cell(cellText))
            End If
        Next

        rtfTab.Rows.Add(row)
    End Sub

    ''' <summary>
    ''' returns TRUE if the family contains an icon
    ''' </summary>
    ''' <param name="patLst"> List of Patents</param>
    ''' <returns>Boolean</returns>
    Public Shared Function FamilyHasIcon(ByVal patLst As Dictionary(Of Long, VelneZa.SipPatentMember)) As Boolean
        For Each pat As VelneZa.SipPatentMember In patLst.Values
            ' Only the Boolean is needed, so no image is kept.
            If GetDocStatImage(pat, Nothing) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Return status image 
    ''' </summary>
    ''' <param name="p">active patent</param>
    ''' <returns>Image</returns>
    Private Function GetMemStatImage(ByVal p As VelneZa.SipPatentMember) As Image
        If p.IsNotRel Then
            Return My.Resources.NotRel_13
        ElseIf p.IsRead Then
            Return My.Resources.Read_13
        Else
            Return My.Resources.Unread_13
        End If
    End Function

    ''' <summary>
    ''' Returns document status icon
    ''' </summary>
    ''' <param name="p">Active patent</param>
    ''' <returns>Image</returns>
    Private Shared Function GetDocStatImage(ByVal p As VelneZa.SipPatentMember) As Image
        Dim img As Image = Nothing
        Dim imgNew As Image = Nothing

        If GetDocStatImage(p, img) Then
            Dim img20 As Image

            Try
                ' Icons larger than 20 pixels in either direction are scaled to 20x20. If scaling
                ' fails, the original size is used.
                If img.Height > 20 OrElse img.Width > 20 Then
                    img20 = Common.Imaging.Graphics.CreateThumbnail(img, 20, 20)
                Else
                    img20 = img
                End If

            Catch ex As Exception
                img20 = img
            End Try

            Dim bmp As New Bitmap(img20.Width, img20.Height)
            Dim g As Graphics = Graphics.FromImage(bmp)
            ' Drawing onto white fills any transparent areas with white.
            g.Clear(Color.White)
            g.DrawImage(img20, 0, 0)
            g.Dispose()
            imgNew = bmp
        Else
            ' A blank 20x20 image keeps rows without a status icon aligned with the others.
            imgNew = New Bitmap(20, 20)
        End If

        Return imgNew
    End Function

    ''' <summary>
    ''' Returns document status icon
    ''' </summary>
    ''' <param name="p">Active patent</param>
    ''' <param name="outImg">Status image</param>
    ''' <returns>TRUE if status image is given</returns>
    Private Shared Function GetDocStatImage(ByVal p As VelneZa.SipPatentMember, ByRef outImg As Image) As Boolean
        Dim gefunden As Boolean = False
        Dim aktLevel As Long = Long.MinValue

        For Each cmt As VelneZa.DocumentComment In p.DocCmtCmtList.Values
            ' Picks the icon of the comment status with the highest Value. Comments whose status
            ' is not in DocCmtStatList are ignored. On equal Values the first one found is kept.
            If p.DocCmtStatList.ContainsKey(cmt.StatId) AndAlso aktLevel < p.DocCmtStatList(cmt.StatId).Value Then
                aktLevel = p.DocCmtStatList(cmt.StatId).Value
                outImg = p.DocCmtStatList(cmt.StatId).Icon
                ' Tracks only the current highest status, so an icon-less top status returns False
                ' even if a lower status had an icon.
                gefunden = (outImg IsNot Nothing)
            End If
        Next
        Return gefunden
    End Function

    ''' <summary>
    ''' returns a Additional Field Value for a doc and field
    ''' </summary>
    ''' <param name="docId">Document ID</param>
    ''' <param name="fldId">Field ID</param>
    ''' <param name="fldValues">Value list</param>
    ''' <returns>Value as string, else empty string</returns>
    Private Function GetFieldValue(ByVal docId As Long, ByVal fldId As Long, ByVal fldValues As VelneZa.AdditionalFieldDataList) As String
        Dim ret As String = ""
        Dim fld As VelneZa.AdditionalFieldData = Nothing

        If GetFieldData(docId, fldId, fldValues, fld) Then
            ret = fld.Value
        End If
        Return ret
    End Function

    ''' <summary>
    ''' returns a Additional Field for a doc and field
    ''' </summary>
    ''' <param name="outFld">Field class</param>
    ''' <param name="docId">Document ID</param>
    ''' <param name="fldId">Field ID</param>
    ''' <param name="fldValues">Value list</param>
    ''' <returns>TRUE if the field was found</returns>
    Private Function GetFieldData(ByVal docId As Long, ByVal fldId As Long, ByVal fldValues As VelneZa.AdditionalFieldDataList, ByRef outFld As VelneZa.AdditionalFieldData) As Boolean

        ' Returns the first entry matching both document and field. Without a match, outFld is
        ' left unchanged.
        For Each fldVal As VelneZa.AdditionalFieldData In fldValues
            If fldVal.DocId = docId And fldVal.FldId = fldId Then
                outFld = fldVal
                Return True
            End If
        Next
        Return False
    End Function


    ''' <summary>
    ''' Add Column header to table
    ''' </summary>
    ''' <param name="rtfTab">raw table</param>
    ''' <param name="fldLst">Field list</param>
    ''' <param name="showIcon">Boolean</param>
    ''' <param name="sortId">sort id</param>
    ''' <param name="order">sort order</param>
    Private Sub AddHeaderRow(ByVal rtfTab As Common.Data.RTF.Table, ByVal fldLst As VelneZa.AdditionalFieldList, ByVal showIcon As Boolean, ByVal sortId As Integer, ByVal order As Windows.Forms.SortOrder)
        Dim hRow As New Common.Data.RTF.Table.Row
        Dim hCellData As New List(Of Common.Data.RTF.Element)
        Dim actIco As Image
        ' The active sort column shows the direction arrow. All other sortable columns show the
        ' disabled arrow.
        If order = Windows.Forms.SortOrder.Ascending Then
            actIco = My.Resources.SortArrowD
        Else
            actIco = My.Resources.SortArrowU
        End If
        Dim disIco As Image = My.Resources.SortArrowDisabled
        Dim hCellData3 As New List(Of Common.Data.RTF.Element)


        ' Placeholder matching the start-mode image in body rows, so the header text starts at the
        ' same position.
        hCellData.Add(New Common.Data.RTF.Image(New Bitmap(20, 20)))

        ' Matches the document status icon and space added to body rows when showIcon is set.
        If showIcon Then
            hCellData.Add(New Common.Data.RTF.Image(New Bitmap(20, 20)))
            hCellData.Add(New Common.Data.RTF.Text(" "))
        End If

        hCellData.Add(GetHeaderText("Document:"))

        If sortId = Column.Doc Then
            hCellData.Add(New Common.Data.RTF.Image(actIco))
        Else
            hCellData.Add(New Common.Data.RTF.Image(disIco))
        End If

        hRow.Cells.Add(New Common.Data.RTF.Table.Cell(hCellData.ToArray))

        'Legal State
        If ColumnVisible(Column.LS) Then
            hCellData3.Add(GetHeaderText("LS:"))
            If sortId = Column.LS Then
                hCellData3.Add(New Common.Data.RTF.Image(actIco))
            Else
                hCellData3.Add(New Common.Data.RTF.Image(disIco))
            End If
            If ColumnVisible(Column.PDF) Or ColumnVisible(Column.Lnk) Then
                hCellData3.Add(New Common.Data.RTF.Text("   "))
            End If
        End If

        'PDF
        If ColumnVisible(Column.PDF) Then
            hCellData3.Add(GetHeaderText("PDF:"))
            If ColumnVisible(Column.Lnk) Then
                hCellData3.Add(New Common.Data.RTF.Text("   "))
            End If
        End If

        If ColumnVisible(Column.Lnk) Then
            hCellData3.Add(GetHeaderText("Link:"))
        End If

        If ColumnVisible(Column.LS) Or ColumnVisible(Column.PDF) Or ColumnVisible(Column.Lnk) Then
            hRow.Cells.Add(New Common.Data.RTF.Table.Cell(hCellData3.ToArray))
        End If

        'App No
        If ColumnVisible(Column.AppNo) Then
            If sortId = Column.AppNo Then
                hRow.Cells.Add(New Common.Data.RTF.Table.Cell(New Common.Data.RTF.Element() {New Common.Data.RTF.Text("App No:"), New Common.Data.RTF.Image(actIco)}))
            Else
                hRow.Cells.Add(New Common.Data.RTF.Table.Cell(New Common.Data.RTF.Element() {New Common.Data.RTF.Text("App No:"), New Common.Data.RTF.Image(disIco)}))
            End If
        End If

        'Published
        If ColumnVisible(Column.Pub) Then
            If sortId = Column.Pub Then
                hRow.Cells.Add(New Common.Data.RTF.Table.Cell(New Common.Data.RTF.Element() {GetHeaderText("Published:"), New Common.Data.RTF.Image(actIco)}))
            Else
                hRow.Cells.Add(New Common.Data.RTF.Table.Cell(New Common.Data.RTF.Element() {GetHeaderText("Published:"), New Common.Data.RTF.Image(disIco)}))
            End If
        End If

        'Prio / Filed
        If ColumnVisible(Column.Filed) Then
            If sortId = Column.Filed Then
                hRow.Cells.Add(New Common.Data.RTF.Table.Cell(New Common.Data.RTF.Element() {GetHeaderText("Filed:"), New Common.Data.RTF.Image(actIco)}))
            Else
                hRow.Cells.Add(New Common.Data.RTF.Table.Cell(New Common.Data.RTF.Element() {GetHeaderText("Filed:"), New Common.Data.RTF.Image(disIco)}))
            End If
        End If

        'Additional Fields
        For Each fldId As Integer In mShownCols
            If fldLst.ContainsKey(fldId) Then
                Dim hCellData4 As New List(Of Common.Data.RTF.Element)

                hCellData4.Add(GetHeaderText(fldLst(fldId).Name & ":"))

                ' Additional field ids double as sort ids, so a field sorts by its own id.
                If fldId = sortId Then
                    hCellData4.Add(New Common.Data.RTF.Image(actIco))
                Else
                    hCellData4.Add(New Common.Data.RTF.Image(disIco))
                End If

                hRow.Cells.Add(New Common.Data.RTF.Table.Cell(hCellData4.ToArray))
            End If
        Next
        rtfTab.Rows.Add(hRow)
    End Sub

    ''' <summary>
    ''' Makes header text without underline and bold
    ''' </summary>
    ''' <param name="inText">Text</param>
    ''' <returns>Header text</returns>
    Private Function GetHeaderText(ByVal inText As String) As Common.Data.RTF.Text
        Dim ret As New Common.Data.RTF.Text(inText)
        ret.Bold = False
        ret.Unterlined = False
        Return ret
    End Function

    ''' <summary>
    ''' adds Columns to rtf table
    ''' </summary>
    ''' <param name="rtfTab">raw table</param>
    ''' <param name="fldLst">field list</param>
    Private Sub MakeColumns(ByVal rtfTab As Common.Data.RTF.Table, ByVal fldLst As VelneZa.AdditionalFieldList)
        Dim colFamMem As New Common.Data.RTF.Table.Column(2000)
        Dim colLS As New Common.Data.RTF.Table.Column(2000)
        Dim colAppNo As New Common.Data.RTF.Table.Column(2000)
        Dim colPub As New Common.Data.RTF.Table.Column(2000)
        Dim colFiled As New Common.Data.RTF.Table.Column(2000)

        rtfTab.Columns.Add(colFamMem)

        ' Legal state, PDF and link share one column, recorded in mShownCols under Column.LS. Header and
        ' body rows apply the same visibility checks, so their cells line up with these columns.
        If ColumnVisible(Column.LS) Or ColumnVisible(Column.PDF) Or ColumnVisible(Column.Lnk) Then
            rtfTab.Columns.Add(colLS)
            mShownCols.Add(Column.LS)
        End If

        If ColumnVisible(Column.AppNo) Then
            rtfTab.Columns.Add(colAppNo)
            mShownCols.Add(Column.AppNo)
        End If

        If ColumnVisible(Column.Pub) Then
            rtfTab.Columns.Add(colPub)
            mShownCols.Add(Column.Pub)
        End If

        If ColumnVisible(Column.Filed) Then
            rtfTab.Columns.Add(colFiled)
            mShownCols.Add(Column.Filed)
        End If

        If fldLst.Count > 0 Then
            ' Each additional field column gets an equal share of the width left after two
            ' 2000-wide columns. The share is split over all fields, not just visible ones. E.g. 4
            ' fields give (11000 - 2000 - 2000) / 4 = 1750.
            Dim fLstW As Integer = Convert.ToInt32((TABLE_WIDTH - colFamMem.Width - colPub.Width) / fldLst.Count)

            Dim fldAnz As Integer = 2

            For Each fld As VelneZa.AdditionalField In fldLst.Values
                If ColumnVisible(fld.Id) Then
                    fldAnz += 1
                    mShownCols.Add(fld.Id)
                    rtfTab.Columns.Add(New Common.Data.RTF.Table.Column(fLstW))
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Creates the RTF table
    ''' </summary>
    ''' <param name="rtfDoc">raw rtf document</param>
    ''' <param name="rtfTab">raw rtf table</param>
    ''' <param name="showIcon">Boolean</param>
    ''' <returns>Table as RTF</returns>
    Private Function CreateTableText(ByVal rtfDoc As Common.Data.RTF.Document, ByVal rtfTab As Common.Data.RTF.Table, ByVal showIcon As Boolean) As String
        Dim maxTabSizeLst As Dictionary(Of Integer, Integer) = GetMaxCellsSize(rtfTab)

        Dim sb As New System.Text.StringBuilder
        Dim tmpBmp As New Bitmap(1, 1)
        Dim g As Drawing.Graphics = Drawing.Graphics.FromImage(tmpBmp)
        Dim dpiX As Integer = Convert.ToInt32(g.DpiX)
        ' Twips per screen pixel, e.g. 1440 / 96 dpi = 15. It scales the tab stops below.
        Dim f As Integer = Convert.ToInt32(1440 / dpiX)
        g.Dispose()
        tmpBmp.Dispose()

        sb.Append("{\rtf1\ansi\ansicpg1252\deff0{\fonttbl{\f0\fnil\fcharset0 Verdana;}}" & _
                  rtfDoc.ColorTable.RTF & "\fs18\sl300")

        Dim tabLen As Integer = 0

        If showIcon = True Then
            tabLen = 20 * f
        End If

        ' One tab stop per column boundary. Each stop is the widest text in the column plus 3, at
        ' 9 pixels per character. E.g. 10 characters at 15 twips per pixel adds 9 * 13 * 15 = 1755
        ' twips.
        For c As Integer = 1 To rtfTab.Columns.Count - 1
            tabLen += 9 * (maxTabSizeLst(c) + 3) * f
            sb.Append("\tx" & tabLen.ToString)
        Next

        ' Rows and cells are indexed from 1, and row 1 is the header. Every row must hold a cell
        ' for each column index, in the order MakeColumns added the columns.
        For rw As Integer = 1 To rtfTab.Rows.Count
            For cc As Integer = 1 To rtfTab.Columns.Count
                Dim cellText As String = GetCellText(rtfTab.Rows(rw).Cells(cc))
                Dim cellTextFull As String = rtfTab.Rows(rw).Cells(cc).RTF
                If cc > 1 Then
                    sb.Append("\tab ")
                End If
                ' Column 2 is the combined legal state/PDF/link column whenever it is shown,
                ' because MakeColumns adds it directly after the member column. It holds images,
                ' so padding it by text length would misplace the following tab.
                If cc = 2 And mShownCols.Contains(Column.LS) Then
                    'do not accumulate text  in LS colums
                    sb.Append(cellTextFull)
                Else
                    sb.Append(AccumulateText(cellText, cellTextFull, maxTabSizeLst(cc)))
                End If
            Next
            sb.Append("\line")
            ' After the header only, a 1-point, 5-point-font paragraph adds a thin gap before the
            ' body rows.
            If rw = 1 Then sb.Append("\fs10\sl1\par\fs18\sl300")
        Next

        If familyTooBig = True Then
            sb.Append("\par ...")
        End If

        sb.Append("}")
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Accumulates text to max text size
    ''' </summary>
    ''' <param name="inText">text to be accumulated</param>
    ''' <param name="inRTF">full rtf</param>
    ''' <param name="tSize">max table size</param>
    ''' <returns>accumulated RTF cell text</returns>
    Private Function AccumulateText(ByVal inText As String, ByVal inRTF As String, ByVal tSize As Integer) As String
        ' Pads with spaces up to the widest cell in the column, e.g. "EP123" with size 9 gets 4
        ' spaces.
        If inText.Length < tSize Then
            Return inRTF & StrDup(tSize - inText.Length, " ")
        Else
            Return inRTF
        End If
    End Function

    ''' <summary>
    ''' Gets max cell size for each shown column
    ''' </summary>
    ''' <param name="rtfTab">RTF table</param>
    ''' <returns>list with column and its max cell size</returns>
    Private Function GetMaxCellsSize(ByVal rtfTab As Common.Data.RTF.Table) As Dictionary(Of Integer, Integer)
        Dim retLst As New Dictionary(Of Integer, Integer)
        Try
            For c As Integer = 1 To rtfTab.Columns.Count
                ' Columns with no cells in any row keep a width of 0.
                If Not retLst.ContainsKey(c) Then retLst.Add(c, 0)
                For r As Integer = 1 To rtfTab.Rows.Count
                    If rtfTab.Rows(r).Cells.ContainsKey(c) Then
                        Dim cellSize As Integer = GetCellTextSize(rtfTab.Rows(r).Cells(c))
                        If retLst(c) < cellSize Then
                            retLst(c) = cellSize
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            ' On error the sizes gathered so far are returned, and missing columns then fail at
            ' lookup.
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
        Return retLst
    End Function

    ''' <summary>
    ''' Gets the cells text
    ''' </summary>
    ''' <param name="c">the cell to get text from</param>
    ''' <returns>String - the cells text</returns>
    Private Function GetCellText(ByVal c As Common.Data.RTF.Table.Cell) As String
        Dim ret As String = ""
        For Each i As Common.Data.RTF.Element In c.Elements.Values
            If TypeOf (i) Is Common.Data.RTF.Text Then
                ret &= DirectCast(i, Common.Data.RTF.Text).Text
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Gets the cells text
    ''' </summary>
    ''' <param name="c">the cell to get text from</param>
    ''' <returns>Integer - the cells text len</returns>
    Private Function GetCellTextSize(ByVal c As Common.Data.RTF.Table.Cell) As Integer
        Dim ret As String = ""
        For Each i As Common.Data.RTF.Element In c.Elements.Values
            If TypeOf (i) Is Common.Data.RTF.Text Then
                ret &= DirectCast(i, Common.Data.RTF.Text).Text
            End If
            ' Colour markers and anything after the first line break do not count toward the
            ' width.
            ret = ret.Replace("\##clrB1##", "").Replace("\##clrB0##", "")
            ret = ret.Replace("\##clrGRAY1##", "").Replace("\##clrGRAY0##", "")

            If ret.Contains(Chr(10)) Then
                ret = ret.Substring(0, ret.IndexOf(Chr(10)))
                Exit For
            End If

            If ret.Contains(Chr(13)) Then
                ret = ret.Substring(0, ret.IndexOf(Chr(13)))
                Exit For
            End If
        Next
        Return ret.Length
    End Function

    ''' <summary>
    ''' check if column is VISIBLE
    ''' </summary>
    ''' <param name="colKey">ID of column</param>
    ''' <returns>Boolean</returns>
    Public Function ColumnVisible(ByVal colKey As Integer) As Boolean
        Return ColumnVisible(optLst, colKey)
    End Function

    ''' <summary>
    ''' check if column is VISIBLE
    ''' </summary>
    ''' <param name="inOptLst">Option listwith all options</param>
    ''' <param name="colKey">ID of column</param>
    ''' <returns>Boolean</returns>
    Public Shared Function ColumnVisible(ByVal inOptLst() As VelneZa.ServerOptionList.SvrOpt, ByVal colKey As Integer) As Boolean
        ' Columns with no option entry are visible by default. If several entries share a column
        ' id, the last one decides, and Val2 > 0 means shown.
        Dim showCol As Boolean = True
        For Each sOpt As VelneZa.ServerOptionList.SvrOpt In inOptLst
            If sOpt.Val1 = colKey Then
                showCol = sOpt.Val2 > 0
            End If
        Next
        Return showCol
    End Function
End Class
