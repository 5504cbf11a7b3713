' Shows a scrollable, selectable list of variable-height rows and creates row controls only for
' the rows that currently fit in the visible area. RowValues holds the data for every row by
' index, and SipListRow controls are pooled, placed in the row panel, and moved by pixel offsets.
' ScrollRows is the single layout pass behind the mouse wheel, the scroll bar, the keys and
' resizing: it shifts the rows, drops rows that are off screen, fills any gaps from RowValues,
' then updates the scroll bar and the row widths. Mouse and key events from every nested child are
' routed into shared handlers that drive the selection and the scrolling.
Imports System.Windows.Forms
Imports System.Drawing
Imports Common.Collections

Namespace Controls
#Region "Definitions"
    ''' <summary>
    ''' Row data (RowValues) and the row controls on screen are kept separate. Many loops read
    ''' RowValues(idx) for idx from 0 to Count - 1, so its keys must run without gaps from 0.
    ''' </summary>
    Public Class SipList
        Inherits UserControl

#Region "Properties"
        ''' <summary>
        ''' Each scroll bar unit stands for 40 pixels of content, both when the bar is set and when
        ''' it is read back.
        ''' </summary>
        Private WithEvents mScrollBar As New VScrollBar
        Protected WithEvents mColumnPanel As New SipListColumnPanel
        ''' <summary>
        ''' mRowPanel holds only the row controls on screen; mSeparatePanel is a plain spacer
        ''' between the header and the rows.
        ''' </summary>
        Protected mSeparatePanel As New Panel, mRowPanel As New Panel
        ''' <summary>
        ''' Anchor for shift-range selection; only a plain mouse click sets it.
        ''' </summary>
        Private mSelectedRow As Long = 0
        ''' <summary>
        ''' Modifier state recorded by DoKeyDown and cleared by DoKeyUp, so that mouse clicks can
        ''' tell a Control-click or Shift-click.
        ''' </summary>
        Private mControl, mShift As Boolean
        Public ColValues As New ColumnInfoList
        Public RowValues As New RowInfoList
        ''' <summary>
        ''' Pool of every row control created since the last ClearRowPanel, whether shown or not;
        ''' rows whose IsUsed flag is False are reused before new ones are created.
        ''' </summary>
        Private mRowPanelList As New List(Of SipListRow)
        ''' <summary>
        ''' Controls that already have the shared handlers attached, so a pooled row that is removed
        ''' and added again is not wired twice.
        ''' </summary>
        Private mRowEventSetList As New List(Of Control)
        Private mFirstDisplayedIndex As Integer = 0
        ''' <summary>
        ''' Type created by Activator.CreateInstance for each new row; it must be SipListRow or a
        ''' subclass with a parameterless constructor.
        ''' </summary>
        Private mRowType As Type = GetType(SipListRow)
#End Region

#Region "Constructors"
        Public Sub New()
            MyBase.New()
            ' Field initializers have run by this point, so mRowType already holds the default
            ' SipListRow type.
            Init(mRowType)
        End Sub

        Public Sub New(ByVal inType As Type)
            MyBase.New()
            Init(inType)
        End Sub
#End Region

#Region "Initialization"
        ''' <summary>
        ''' WinForms docks controls in reverse order of addition. The scroll bar therefore takes the
        ''' full right edge, the header docks at the top, the 10-pixel spacer sits under it, and the
        ''' row panel fills what is left. Changing the order of the Add calls changes this layout.
        ''' </summary>
        Public Sub Init(ByVal inType As Type)
            mRowType = inType
            Me.BackColor = Color.White
            mColumnPanel.Dock = DockStyle.Top
            mColumnPanel.Height = 22
            mRowPanel.Dock = DockStyle.Fill
            mScrollBar.Dock = DockStyle.Right
            mSeparatePanel.Dock = DockStyle.Top
            mSeparatePanel.Height = 10
            mSeparatePanel.BackColor = Color.White
            Me.Controls.Add(mRowPanel)
            Me.Controls.Add(mSeparatePanel)
            Me.Controls.Add(mColumnPanel)
            Me.Controls.Add(mScrollBar)
        End Sub

        Public Sub SetBGImage(ByVal inImg As Image)
            mRowPanel.BackgroundImage = inImg
            mRowPanel.BackgroundImageLayout = ImageLayout.Center
        End Sub

        Public Sub InitColumns()
            Dim idx As Integer
            mColumnPanel.Controls.Clear()
            ' The columns are added from the last index down to 0 and looked up by key, so
            ' ColValues keys must be 0 to Count - 1.
            For idx = ColValues.Count - 1 To 0 Step -1
                mColumnPanel.Add(ColValues(idx))
            Next
            mColumnPanel.PerformColumnResize()
        End Sub
#End Region

#Region "Row Handling"
        ''' <summary>
        ''' Row controls are released before the data is emptied. SetScrollBar then finds no content
        ''' height and hides the bar.
        ''' </summary>
        Public Sub Clear()
            ClearRowPanel()
            RowValues.Clear()
            SetScrollBar()
        End Sub

        ''' <summary>
        ''' Disposes the displayed and pooled rows and empties the pool, so the next GetRowPanel
        ''' creates new rows.
        ''' </summary>
        Private Sub ClearRowPanel()
            Dim row As SipListRow
            Dim rows() As SipListRow = GetRowList()
            For Each row In mRowPanelList
                If Not row.IsUsed Then row.Dispose()
            Next
            mRowPanelList.Clear()
            For Each row In rows
                row.Dispose()
                mRowPanel.Controls.Remove(row)
            Next
        End Sub

        ''' <summary>
        ''' A layout pass with no movement. It pins, trims and fills the rows and refreshes the
        ''' scroll bar. If no row is shown yet, AddRowsBelow starts at index 0, so calling this
        ''' after filling RowValues shows the list from the top.
        ''' </summary>
        Public Sub UpdateRows()
            ScrollRows(0)
        End Sub

        ''' <summary>
        ''' Positive px moves the rows down, which shows content nearer the top; negative px shows
        ''' content nearer the end. The rows are placed first so that RemoveRowsOutOfRange judges
        ''' their final positions. Removed rows return to the pool before AddRowsToEmptySpace asks
        ''' for new ones. The scroll bar is set last because GetScrollInfos reads the row positions.
        ''' </summary>
        Private Sub ScrollRows(ByVal px As Integer)
            MoveRows(px)
            RemoveRowsOutOfRange()
            AddRowsToEmptySpace()
            SetScrollBar()
            UpdateRowWidth()
            mColumnPanel.PerformColumnResize()
        End Sub

        ''' <summary>
        ''' A jump larger than the panel height is not done by moving rows. ShowRowAtPosition
        ''' rebuilds the view around the target position, and moveAll then stops the per-row layout
        ''' below.
        ''' </summary>
        Private Sub MoveRows(ByVal px As Integer)
            Dim inverse As Integer = IIf(px < 0, px * -1, px)
            Dim topPos As Integer = 0
            Dim moveAll As Boolean = True
            Dim oldRows() As SipListRow = GetRowList()
            If inverse > mRowPanel.Height Then
                ShowRowAtPosition(oldRows, px)
                oldRows = GetRowList()
                moveAll = False
            End If
            If oldRows.Length > 0 Then
                ' Pins the list to the top when the rows all fit, or when the first row would move
                ' below the top edge.
                If GetAllRowsHeight() < mRowPanel.Height And oldRows(0).Index = 0 Then
                    topPos = 0
                ElseIf oldRows(0).Index = 0 And oldRows(0).Top + px > 0 Then
                    topPos = 0
                ElseIf IsEndOfList(oldRows) And oldRows(oldRows.Length - 1).Bottom + px < mRowPanel.Height Then
                    With oldRows(oldRows.Length - 1)
                        If .Top <> mRowPanel.Height - RowValues(.Index).Height Then
                            ClearRowPanel()
                            mRowPanel.Controls.Add(GetRowPanel(.Index, mRowPanel.Height - RowValues(.Index).Height))
                        End If
                    End With
                    Exit Sub
                Else
                    topPos = oldRows(0).Top + px
                End If
                If moveAll Then
                    ' The rows are stacked from topPos using the heights stored in RowValues, so
                    ' any height change in the data is applied here as well.
                    For Each row As SipListRow In oldRows
                        With row
                            .Top = topPos
                            .Width = mRowPanel.Width
                            .Height = RowValues(.Index).Height
                            topPos += .Height
                        End With
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' First finds the content offset of the panel top: the heights of the rows above the first
        ''' shown row plus how far that row is scrolled out. For example, with 20-pixel rows, a
        ''' first row at index 3 and Top -5, the offset is 65. With px = -300 the target is 365.
        ''' Index 18 covers 360 to 380, so it is placed at 360 - 365 = -5. A single row is placed,
        ''' and the later steps fill around it. At least one row must be shown.
        ''' </summary>
        Private Sub ShowRowAtPosition(ByVal rows() As SipListRow, ByVal px As Integer)
            Dim actPos As Integer = 0
            Dim newpos As Integer = 0
            Dim addedPos As Integer = 0
            For idx As Integer = 0 To RowValues.Count - 1
                Dim ifo As SipRowInfo = RowValues(idx)
                If idx < rows(0).Index Then actPos += ifo.Height
                If idx = rows(0).Index Then
                    actPos += rows(0).Top * -1
                    newpos = actPos + (px * -1)
                    Exit For
                End If
            Next
            For idx As Integer = 0 To RowValues.Count - 1
                Dim ifo As SipRowInfo = RowValues(idx)
                addedPos += ifo.Height
                If addedPos > newpos Then
                    ClearRowPanel()
                    mRowPanel.Controls.Add(GetRowPanel(idx, addedPos - ifo.Height - newpos))
                    Exit Sub
                End If
            Next
        End Sub

        ''' <summary>
        ''' Returns the content offset, in pixels, of the panel top, computed as in
        ''' ShowRowAtPosition; mScrollBar_Scroll compares it with the new bar value. At least one
        ''' row must be shown.
        ''' </summary>
        Private Function GetActRowPos() As Integer
            Dim actPos As Integer = 0
            Dim rows() As SipListRow = GetRowList()
            For idx As Integer = 0 To RowValues.Count - 1
                Dim ifo As SipRowInfo = RowValues(idx)
                If idx < rows(0).Index Then actPos += ifo.Height
                If idx = rows(0).Index Then
                    actPos += rows(0).Top * -1
                    Exit For
                End If
            Next
            Return actPos
        End Function

        Private Function IsEndOfList(ByVal rows() As SipListRow) As Boolean
            Return rows(rows.Length - 1).Index = RowValues.Count - 1
        End Function

        ''' <summary>
        ''' A row counts as out of range when its top is below the panel or its bottom is at or
        ''' above 0. It is marked unused and removed from the panel but stays in the pool for
        ''' GetUnusedRow.
        ''' </summary>
        Private Sub RemoveRowsOutOfRange()
            For Each row As SipListRow In GetRowList()
                If row.Top > mRowPanel.Height Or row.Top + row.Height <= 0 Then
                    row.IsUsed = False
                    mRowPanel.Controls.Remove(row)
                End If
            Next
        End Sub

        Private Sub AddRowsToEmptySpace()
            AddRowsAbove()
            AddRowsBelow()
        End Sub

        ''' <summary>
        ''' GetRowList is ordered top to bottom, so the reverse loop ends on element 0 and leaves
        ''' the Top and Index of the highest row. Rows above it are then stacked upward until the
        ''' top edge is covered or index 0 has been added.
        ''' </summary>
        Private Sub AddRowsAbove()
            Dim topPos As Integer = mRowPanel.Height
            Dim rows() As SipListRow = GetRowList()
            Dim rowIdx As Integer = -1
            If rows.Length > 0 Then
                For idx As Integer = rows.Length - 1 To 0 Step -1
                    With rows(idx)
                        topPos = .Top
                        rowIdx = .Index
                    End With
                Next
                Do Until topPos <= 0
                    rowIdx -= 1
                    If Not RowValues.ContainsKey(rowIdx) Then Exit Do
                    topPos -= RowValues(rowIdx).Height
                    mRowPanel.Controls.Add(GetRowPanel(rowIdx, topPos))
                Loop
            End If
        End Sub

        ''' <summary>
        ''' The start is the first row's Top plus the heights of all shown rows, which gives the
        ''' bottom of the last row. Rows are appended after the last index until the panel is full
        ''' or the keys run out.
        ''' </summary>
        Private Sub AddRowsBelow()
            Dim rows() As SipListRow = GetRowList()
            Dim rowIdx As Integer = -1
            Dim topPos As Integer = 0
            If rows.Length > 0 Then
                topPos = rows(0).Top
            End If
            For Each row As SipListRow In rows
                topPos += row.Height
                rowIdx = row.Index
            Next
            Do Until topPos >= mRowPanel.Height
                rowIdx += 1
                If Not RowValues.ContainsKey(rowIdx) Then Exit Do
                mRowPanel.Controls.Add(GetRowPanel(rowIdx, topPos))
                topPos += RowValues(rowIdx).Height
            Loop
        End Sub

        ''' <summary>
        ''' A pooled row is filled with the new data, its cells are sized to the current column
        ''' widths, and it is put in the panel here. A new row is only created and pooled, so
        ''' callers still add the result to mRowPanel themselves. Both paths mark the row as used.
        ''' </summary>
        Private Function GetRowPanel(ByVal idx As Integer, ByVal top As Integer) As SipListRow
            Dim row As SipListRow = Nothing
            SyncLock Me

                row = GetUnusedRow()
                If row Is Nothing Then
                    row = CreateNewRow(idx, top)
                Else
                    row.Index = idx
                    row.Top = top
                    row.SetInfo(RowValues(idx))
                    AjustRowCells(mColumnPanel.GetColumnInfos, New SipListRow() {row})
                    mRowPanel.Controls.Add(row)
                End If
                row.IsUsed = True

            End SyncLock
            Return row
        End Function

        Private Function CreateNewRow(ByVal idx As Integer, ByVal top As Integer) As SipListRow
            Dim row As SipListRow = Activator.CreateInstance(mRowType)
            Dim ifo As SipRowInfo = RowValues(idx)
            row.Width = mRowPanel.Width
            row.Top = top
            row.Height = ifo.Height
            row.Index = idx
            ' Cells are built from ColValues here, only when a row is created; reused rows keep
            ' their cells and only get widths through AjustRowCells.
            row.InitCells(ColValues)
            row.SetInfo(ifo)
            mRowPanelList.Add(row)
            Return row
        End Function

        Private Function GetUnusedRow() As SipListRow
            For Each row As SipListRow In mRowPanelList
                If Not row.IsUsed Then Return row
            Next
            Return Nothing
        End Function

        Protected Overridable Function GetValidRowHight(ByVal ifo As SipRowInfo) As Integer
            Return ifo.Height
        End Function

        Private Sub UpdateRowWidth()
            For Each row As SipListRow In GetRowList()
                row.Width = mRowPanel.Width
            Next
        End Sub

        ''' <summary>
        ''' The panel may hold other controls, so only rows are kept. They are ordered by the Top
        ''' property because callers treat element 0 as the highest row and the last element as the
        ''' lowest.
        ''' </summary>
        Private Function GetRowList() As SipListRow()
            Dim list As New List(Of SipListRow)
            For Each ctrl As Control In mRowPanel.Controls
                If TypeOf (ctrl) Is SipListRow Then
                    list.Add(CType(ctrl, SipListRow))
                End If
            Next
            Dim sorted As New SortedListOf(Of SipListRow) _
            (list.ToArray, "Top", SortedListOf.AttributeType.prop)
            Dim retList As New List(Of SipListRow)
            Dim row As SipListRow = sorted.First
            Do Until row Is Nothing
                retList.Add(row)
                row = sorted.Next
            Loop
            Return retList.ToArray
        End Function
#End Region

#Region "Row Selection Handling"
        ' 0 = normal, 1 = control, 2 = shift
        Private Sub SetRowSelected(ByVal idx As Long)
            SetRowSelected(idx, 0)
        End Sub
        ''' <summary>
        ''' selType 3 selects every row. Type 2 selects the range between the anchor mSelectedRow
        ''' and idx, inclusive, and clears all others. Type 0 selects only idx. Type 1 leaves the
        ''' other rows unchanged. For types 0 and 1 the clicked row is toggled while mControl is set
        ''' and otherwise selected. Only rows on screen get SetInfo; the rest change in RowValues
        ''' alone. In types 0 and 1 the row at idx must be on screen.
        ''' </summary>
        Private Sub SetRowSelected(ByVal idx As Long, ByVal selType As Integer)
            Dim rows() As SipListRow = GetRowList()
            If selType = 2 Then
                If mSelectedRow > idx Then
                    For Each dr As KeyValuePair(Of Long, SipRowInfo) In RowValues
                        If dr.Key <= mSelectedRow And dr.Key >= idx Then
                            dr.Value.Selected = True
                        Else
                            dr.Value.Selected = False
                        End If
                        If RowIsDisplayed(rows, dr.Key) Then
                            GetRow(rows, dr.Key).SetInfo(dr.Value)
                        End If
                    Next
                Else
                    For Each dr As KeyValuePair(Of Long, SipRowInfo) In RowValues
                        If dr.Key >= mSelectedRow And dr.Key <= idx Then
                            dr.Value.Selected = True
                        Else
                            dr.Value.Selected = False
                        End If
                        If RowIsDisplayed(rows, dr.Key) Then
                            GetRow(rows, dr.Key).SetInfo(dr.Value)
                        End If
                    Next
                End If
            ElseIf selType = 3 Then
                For Each dr As KeyValuePair(Of Long, SipRowInfo) In RowValues
                    dr.Value.Selected = True
                Next
                For Each row As SipListRow In rows
                    row.SetInfo(RowValues(row.Index))
                Next
            Else
                For Each dr As KeyValuePair(Of Long, SipRowInfo) In RowValues
                    If dr.Key = idx Then
                        If mControl Then
                            dr.Value.Selected = Not dr.Value.Selected
                        Else
                            dr.Value.Selected = True
                        End If
                        GetRow(rows, idx).SetInfo(dr.Value)
                    Else
                        If selType = 0 Then dr.Value.Selected = False
                        If RowIsDisplayed(rows, dr.Key) Then
                            GetRow(rows, dr.Key).SetInfo(dr.Value)
                        End If
                    End If
                Next
            End If
        End Sub

        Protected Function RowIsDisplayed(ByVal idx As Long) As Boolean
            Return RowIsDisplayed(GetRowList, idx)
        End Function

        Protected Function RowIsDisplayed(ByVal rows() As SipListRow, ByVal idx As Long) As Boolean
            Return GetRow(rows, idx) IsNot Nothing
        End Function

        Protected Function GetRow(ByVal idx As Integer) As SipListRow
            Return GetRow(GetRowList(), idx)
        End Function

        ''' <summary>
        ''' A linear search by row index over the given snapshot; returns Nothing when that index
        ''' has no row on screen.
        ''' </summary>
        Protected Function GetRow(ByVal rows() As SipListRow, ByVal idx As Integer) As SipListRow
            For Each row As SipListRow In rows
                If row.Index = idx Then Return row
            Next
            Return Nothing
        End Function
#End Region

#Region "ScrollBar Handling"
        ''' <summary>
        ''' The pixel values are divided by 40 into bar units. For example, 1000 pixels of content
        ''' in a 200-pixel panel gives max 800, so Maximum is 20 and LargeChange is 10. A position
        ''' of 400 gives Value 10. When all content fits, max is 0 or less and the bar is hidden.
        ''' </summary>
        Private Sub SetScrollBar()
            Dim max, act As Integer
            GetScrollInfos(max, act)
            If max > 0 Then
                mScrollBar.Maximum = max / 40
                mScrollBar.LargeChange = Math.Min(10, mScrollBar.Maximum)
                mScrollBar.Value = act / 40
                If Not mScrollBar.Visible Then mScrollBar.Visible = True
            Else
                mScrollBar.Maximum = 0
                mScrollBar.Value = 0
                mScrollBar.Visible = False
            End If
        End Sub

        ''' <summary>
        ''' startPos is first the content position of the panel bottom: the heights before the last
        ''' shown row plus the visible part of that row. Subtracting the panel height gives the
        ''' position of the top. For example, with 20-pixel rows, a 100-pixel panel, and index 9
        ''' ending at Bottom 110, this gives 180 + 10 - 100 = 90. The result is clamped to 0 to max,
        ''' so an empty panel reports 0.
        ''' </summary>
        Private Sub GetScrollInfos(ByRef max As Integer, ByRef act As Integer)
            Dim total As Integer = 0
            Dim startPos As Integer = 0
            Dim rows() As SipListRow = GetRowList()
            Dim lastRow As SipListRow = Nothing
            If rows.Length > 0 Then lastRow = rows(rows.Length - 1)
            For idx As Integer = 0 To RowValues.Count - 1
                Dim ifo As SipRowInfo = RowValues(idx)
                total += ifo.Height
                If rows.Length > 0 Then
                    If idx < lastRow.Index Then startPos += ifo.Height
                    If idx = lastRow.Index Then
                        If lastRow.Bottom > mRowPanel.Height Then
                            startPos += ifo.Height - (lastRow.Bottom - mRowPanel.Height)
                        Else
                            startPos += ifo.Height
                        End If
                    End If
                End If
            Next
            startPos -= mRowPanel.Height
            max = total - mRowPanel.Height
            If startPos > max Then
                startPos = max
            ElseIf startPos < 0 Then
                startPos = 0
            End If
            act = startPos
        End Sub

        ''' <summary>
        ''' Sums only the rows on screen, not every row in RowValues.
        ''' </summary>
        Private Function GetAllRowsHeight() As Integer
            Dim retVal As Integer = 0
            Dim rows() As SipListRow = GetRowList()
            For Each row As SipListRow In rows
                retVal += row.Height
            Next
            Return retVal
        End Function

        ''' <summary>
        ''' Rebuilds the view with idx at the top edge. ScrollRows(0) then fills the rows below, or
        ''' pulls the list back if idx is too near the end to fill the panel. Keys that do not exist
        ''' are ignored.
        ''' </summary>
        Private Sub SetFirstDisplayedIndex(ByVal idx As Integer)
            If RowValues.ContainsKey(idx) Then
                ClearRowPanel()
                mRowPanel.Controls.Add(GetRowPanel(idx, 0))
                ScrollRows(0)
            End If
        End Sub

        ''' <summary>
        ''' Same as SetFirstDisplayedIndex, but idx is aligned to the bottom edge and the rows above
        ''' it are filled in.
        ''' </summary>
        Private Sub SetLastDisplayedIndex(ByVal idx As Integer)
            If RowValues.ContainsKey(idx) Then
                ClearRowPanel()
                mRowPanel.Controls.Add(GetRowPanel(idx, mRowPanel.Height - RowValues(idx).Height))
                ScrollRows(0)
            End If
        End Sub
#End Region

#Region "Select handling"
        ''' <summary>
        ''' Indices come out in ascending order because the loop walks the keys from 0 upward.
        ''' </summary>
        Private Function GetSelectedRows() As Long()
            Dim retList As New List(Of Long)
            For idx As Integer = 0 To RowValues.Count - 1
                If RowValues(idx).Selected Then retList.Add(idx)
            Next
            Return retList.ToArray
        End Function

        ''' <summary>
        ''' With no selection this returns 0, the same value as when row 0 is selected.
        ''' </summary>
        Private Function GetFirstSelectedRow() As Long
            Dim retVal As Long
            Dim rows() As Long = GetSelectedRows()
            If rows.Length > 0 Then
                retVal = rows(0)
            Else
                retVal = 0
            End If
            Return retVal
        End Function

        Private Function GetLastSelectedRow() As Long
            Dim retVal As Long
            Dim rows() As Long = GetSelectedRows()
            If rows.Length > 0 Then
                retVal = rows(rows.Length - 1)
            Else
                retVal = 0
            End If
            Return retVal
        End Function

        ''' <summary>
        ''' These return 0 when no row is shown, so callers cannot tell that case from row 0.
        ''' </summary>
        Private Function GetFirstDisplayedRow() As Long
            Dim retVal As Long
            Dim rows() As SipListRow = GetRowList()
            If rows.Length > 0 Then
                retVal = rows(0).Index
            Else
                retVal = 0
            End If
            Return retVal
        End Function

        Private Function GetLastDisplayedRow() As Long
            Dim retVal As Long
            Dim rows() As SipListRow = GetRowList()
            If rows.Length > 0 Then
                retVal = rows(rows.Length - 1).Index
            Else
                retVal = 0
            End If
            Return retVal
        End Function

        ''' <summary>
        ''' Moves a single selection one row past the first selected row (up) or the last selected
        ''' row (down), and scrolls so that row is fully visible. With no selection, Up does nothing
        ''' because index -1 has no entry, and Down selects row 1.
        ''' </summary>
        Private Sub ScrollOneRow(ByVal isUp As Boolean)
            If isUp Then
                Dim idx As Long = GetFirstSelectedRow() - 1
                If RowValues.ContainsKey(idx) Then
                    If GetRow(idx) Is Nothing Then
                        ' If the neighbour is on screen, its Top is cancelled and the target's
                        ' height is added, so the target lands at the top. For example, a
                        ' neighbour at Top -8 above a 20-pixel target gives a scroll of 28.
                        Dim scrollPos As Integer = 0
                        If GetRow(idx + 1) IsNot Nothing Then
                            scrollPos = GetRow(idx + 1).Top * -1
                        End If
                        scrollPos += RowValues(idx).Height
                        ScrollRows(scrollPos)
                        ' The neighbour was off screen too, so the view jumps instead. The target
                        ' goes to the bottom edge if it lies below the first shown row, and to the
                        ' top edge otherwise.
                        If GetRow(idx) Is Nothing Then
                            If GetFirstDisplayedRow() < idx Then
                                SetLastDisplayedIndex(idx)
                            Else
                                SetFirstDisplayedIndex(idx)
                            End If
                        End If
                        SetRowSelected(idx)
                    Else
                        ' The target is shown but cut off at the top, so the view scrolls by
                        ' exactly that amount.
                        If GetRow(idx).Top < 0 Then
                            ScrollRows(-GetRow(idx).Top)
                        End If
                        SetRowSelected(idx)
                    End If
                End If
            Else
                Dim idx As Long = GetLastSelectedRow() + 1
                If RowValues.ContainsKey(idx) Then
                    If GetRow(idx) Is Nothing Then
                        Dim scrollPos As Integer = 0
                        If GetRow(idx - 1) IsNot Nothing Then
                            ' The amount by which the previous row sticks out below the panel plus
                            ' the target's height; scrolling by the negative of this brings the
                            ' target's bottom to the panel bottom.
                            scrollPos = GetRow(idx - 1).Bottom - mRowPanel.Height
                        End If
                        scrollPos += RowValues(idx).Height
                        ScrollRows(-scrollPos)
                        If GetRow(idx) Is Nothing Then
                            If GetLastDisplayedRow() < idx Then
                                SetLastDisplayedIndex(idx)
                            Else
                                SetFirstDisplayedIndex(idx)
                            End If
                        End If
                        SetRowSelected(idx)
                    Else
                        If GetRow(idx).Bottom > mRowPanel.Height Then
                            ScrollRows(mRowPanel.Height - GetRow(idx).Bottom)
                        End If
                        SetRowSelected(idx)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Scrolls by the panel height less 5 pixels, so a strip of the previous view stays
        ''' visible.
        ''' </summary>
        Private Sub ScrollOnePage(ByVal isUp As Boolean)
            If isUp Then
                ScrollRows(mRowPanel.Height - 5)
            Else
                ScrollRows(-(mRowPanel.Height - 5))
            End If
        End Sub
#End Region

#Region "Event Handlers"

        Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
            ' One wheel notch reports a Delta of 120, so each notch scrolls 40 pixels, the same as
            ' one scroll bar unit. Turning the wheel away from the user shows earlier rows.
            ScrollRows(e.Delta / 120 * 40)
        End Sub

        Private Sub mScrollBar_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mScrollBar.MouseWheel
            ScrollRows(e.Delta / 120 * 40)
        End Sub

        Private Sub mScrollBar_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles mScrollBar.Scroll
            Dim newVal As Integer = e.NewValue
            ' A scroll bar can only reach Maximum - LargeChange + 1 by user input, so the top
            ' reachable value is snapped to Maximum so the last rows can be reached.
            If mScrollBar.Maximum - newVal = mScrollBar.LargeChange - 1 Then newVal = mScrollBar.Maximum
            ' Current pixel position minus the target position. For example, at 400 pixels with a
            ' new value of 5 (200 pixels), the offset is +200, which moves the rows down by 200.
            Dim offset As Double = GetActRowPos() - (newVal * 40)
            If offset <> 0 Then ScrollRows(offset)
        End Sub

        Protected Overrides Sub OnResize(ByVal eventargs As EventArgs)
            MyBase.OnResize(eventargs)
            ' Relayout keeps the panel filled at its new size and updates the scroll bar; it is
            ' skipped when there is no row data.
            If RowValues.Count > 0 Then
                UpdateRows()
            End If
        End Sub

        ''' <summary>
        ''' Row event signature: the row plus the child control that raised the event.
        ''' </summary>
        Private Sub Row_MouseDown(ByVal row As SipListRow, ByVal srcCtrl As Control, _
                                  ByVal e As System.Windows.Forms.MouseEventArgs)
            DoMouseDown(row)
        End Sub
        ''' <summary>
        ''' Receives MouseDown from this control and from every child wired in Ctrl_ControlAdded.
        ''' Only a sender that is a SipListRow changes the selection.
        ''' </summary>
        Private Sub Ctrl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
            DoMouseDown(sender)
        End Sub

        Private Sub Row_KeyUp(ByVal row As SipListRow, ByVal srcCtrl As Control, _
                              ByVal e As System.Windows.Forms.KeyEventArgs)
            DoKeyUp(row, e)
        End Sub
        Private Sub Row_KeyDown(ByVal row As SipListRow, ByVal srcCtrl As Control, _
                                ByVal e As System.Windows.Forms.KeyEventArgs)
            DoKeyDown(row, e)
        End Sub

        Private Sub Ctrl_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
            DoKeyUp(sender, e)
        End Sub
        Private Sub Ctrl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
            DoKeyDown(sender, e)
        End Sub
        Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
            MyBase.OnKeyUp(e)
            DoKeyUp(Me, e)
        End Sub
        Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
            MyBase.OnKeyDown(e)
            DoKeyDown(Me, e)
        End Sub

        ''' <summary>
        ''' Every key is marked handled. Shift+Up/Down scrolls 5 pixels and Control+Up/Down 40
        ''' pixels. Plain Up/Down moves the selection. PageUp/PageDown scroll a page, Control+A
        ''' selects all, and Home/End jump to the first or last row. The modifier flags are recorded
        ''' for later mouse clicks.
        ''' </summary>
        Private Sub DoKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
            e.Handled = True
            If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Then
                If e.Shift Then
                    ScrollRows(IIf(e.KeyCode = Keys.Up, 5, -5))
                ElseIf e.Control Then
                    ScrollRows(IIf(e.KeyCode = Keys.Up, 40, -40))
                Else
                    ScrollOneRow(IIf(e.KeyCode = Keys.Up, True, False))
                End If
            End If
            If e.KeyCode = Keys.Prior Or e.KeyCode = Keys.Next Then
                ScrollOnePage(IIf(e.KeyCode = Keys.Prior, True, False))
            End If
            If e.KeyCode = Keys.A And e.Control Then
                SetRowSelected(-1, 3)
            End If
            If e.KeyCode = Keys.Home Then
                SetFirstDisplayedIndex(0)
            End If
            If e.KeyCode = Keys.End Then
                SetLastDisplayedIndex(RowValues.Count - 1)
            End If
            If e.Shift Then
                mShift = True
            End If
            If e.Control Then
                mControl = True
            End If
        End Sub

        ''' <summary>
        ''' Both the generic modifier value and the key-code value are checked so that the flag is
        ''' cleared however the key release is reported.
        ''' </summary>
        Private Sub DoKeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
            If e.KeyCode = Keys.Shift Or e.KeyCode = Keys.ShiftKey Then
                mShift = False
            End If
            If e.KeyCode = Keys.Control Or e.KeyCode = Keys.ControlKey Then
                mControl = False
            End If
        End Sub

        ''' <summary>
        ''' Focus is taken so that the following key events reach this list. Shift is checked after
        ''' Control, so it wins when both are held. The anchor moves only on a plain click, which
        ''' keeps shift ranges based on the last plain click.
        ''' </summary>
        Private Sub DoMouseDown(ByVal sender As Object)
            Me.Focus()
            If TypeOf (sender) Is SipListRow Then
                Dim selType As Integer = 0
                If mControl Then selType = 1
                If mShift Then selType = 2
                If selType = 0 Then mSelectedRow = CType(sender, SipListRow).Index
                SetRowSelected(CType(sender, SipListRow).Index, selType)
            End If
        End Sub

        ''' <summary>
        ''' Besides this control's own ControlAdded, the handler is attached to each added child's
        ''' ControlAdded too. Controls nested at any depth, including rows later placed in the row
        ''' panel and their cells, therefore route mouse and key events to the shared handlers. Rows
        ''' also get their row-level events.
        ''' </summary>
        Private Sub Ctrl_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
            If Not mRowEventSetList.Contains(e.Control) Then
                mRowEventSetList.Add(e.Control)
                AddHandler e.Control.ControlAdded, AddressOf Ctrl_ControlAdded
                AddHandler e.Control.MouseDown, AddressOf Ctrl_MouseDown
                AddHandler e.Control.KeyDown, AddressOf Ctrl_KeyDown
                AddHandler e.Control.KeyUp, AddressOf Ctrl_KeyUp
                AddHandler e.Control.Disposed, AddressOf Ctrl_Disposed
                If TypeOf (e.Control) Is SipListRow Then
                    AddHandler CType(e.Control, SipListRow).RowMouseDown, AddressOf Row_MouseDown
                    AddHandler CType(e.Control, SipListRow).RowKeyDown, AddressOf Row_KeyDown
                    AddHandler CType(e.Control, SipListRow).RowKeyUp, AddressOf Row_KeyUp
                End If
            End If
        End Sub

        ''' <summary>
        ''' Removing a disposed control lets a new control be wired, and stops the list from holding
        ''' controls that are gone.
        ''' </summary>
        Private Sub Ctrl_Disposed(ByVal sender As Object, ByVal e As EventArgs)
            mRowEventSetList.Remove(CType(sender, Control))
        End Sub

        Private Sub mColumnPanel_ColumnResize(ByVal ci() As SipColumnInfo) Handles mColumnPanel.ColumnResize
            AjustRowCells(ci, GetRowList())
        End Sub

        ''' <summary>
        ''' Sets the width of each row's cell at a column's Index to that column's width. Every row
        ''' must have a cell for every column passed in.
        ''' </summary>
        Private Sub AjustRowCells(ByVal ci() As SipColumnInfo, ByVal rows() As SipListRow)
            For Each col As SipColumnInfo In ci
                For Each row As SipListRow In rows
                    row.GetCellControl(col.Index).Width = col.Width
                Next
            Next
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Row data by row index; the list code expects keys 0 to Count - 1 with no gaps.
    ''' </summary>
    Public Class RowInfoList : Inherits Dictionary(Of Long, SipRowInfo)
    End Class

    ''' <summary>
    ''' Column definitions by column index; InitColumns reads keys 0 to Count - 1.
    ''' </summary>
    Public Class ColumnInfoList : Inherits Dictionary(Of Long, SipColumnInfo)
    End Class

#End Region

End Namespace
