' Extends the standard data grid with a read-only, full-row-select list that draws its own
' selected-row highlight and column headers, and starts drag-and-drop from the selected rows.
' Header hover and press states are kept per column index and read back when header cells are
' painted, so the mouse overrides and the paint routines share that table. A drag is armed by a
' data-cell press, fired by a move of more than 7 pixels and disarmed by mouse-up or drag
' feedback, with modifier keys taken from key events on the grid and its parent. A sort-arrow
' header cell paints glyph and text itself, and a drop-down list turns selected key messages into
' events.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Controls
Public Class SipSimpleView
    Inherits System.Windows.Forms.DataGridView
    Implements System.ComponentModel.ISupportInitialize

    ''' <summary>
    ''' Both data and allowedEffects are passed by reference, so a handler can replace the payload
    ''' or narrow the effects; leaving data as Nothing stops the drag from starting. The three flags
    ''' are the modifier states last seen by the key handlers.
    ''' </summary>
    Public Event PreDragDrop(ByRef data As DataObject, ByRef allowedEffects As DragDropEffects, control As Boolean, shift As Boolean, alt As Boolean)
    ''' <summary>
    ''' Set by EndInit before Init runs, so Init runs at most once per instance.
    ''' </summary>
    Public initDone As Boolean = False
    Public AutomaticCheck As Boolean = True

    ''' <summary>
    ''' Keyed by column index and holding a MouseState; a column with no entry reads as normal.
    ''' </summary>
    Private headerMouseStateList As New Hashtable
    Private cellMDown As Boolean
    Public cellMDownPos As Point
    ''' <summary>
    ''' Rows that were selected when the press landed on an already selected row, kept so the whole
    ''' selection can be restored when the drag starts.
    ''' </summary>
    Private tmpSelList As ArrayList
    Private meBorderColor As Color = Color.Gray
    Private shiftDown As Boolean
    Private controlDown As Boolean
    Private altDown As Boolean
    ''' <summary>
    ''' Index of the column that fills the leftover width; -1 matches no column, so every column
    ''' keeps its own width.
    ''' </summary>
    Private meResizeColumn As Integer = -1
    Private meParent As Control = Nothing
    Private meAutoResizeCols As Boolean = True

    Public Sub New()
        SetStdSettings()
    End Sub

    Protected Sub SetStdSettings()
        ' Grid lines take the background color and the selection foreground equals the normal
        ' foreground, so the grid's own selection look does not stand out and the highlight comes
        ' from DrawRowBackGround and DrawRowBorder.
        Me.RowHeadersVisible = False
        Me.BackgroundColor = Color.White
        Me.GridColor = Me.BackgroundColor
        Me.DefaultCellStyle.ForeColor = Color.Black
        Me.DefaultCellStyle.SelectionForeColor = Me.DefaultCellStyle.ForeColor
        Me.AllowUserToAddRows = False
        Me.AllowUserToDeleteRows = False
        Me.AllowUserToOrderColumns = False
        Me.AllowUserToResizeRows = False
        ' With EditProgrammatically, cells only go into edit mode when code calls BeginEdit, so
        ' clicks and typing never open an editor.
        Me.EditMode = DataGridViewEditMode.EditProgrammatically
        Me.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        Me.BorderStyle = System.Windows.Forms.BorderStyle.None
    End Sub

    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        ' Nothing runs in the designer. initDone is set first because the interface call below
        ' dispatches back to this same method, which then sees the flag and returns without
        ' calling Init again.
        If Not (Me.DesignMode Or Me.initDone) Then
            Me.initDone = True
            DirectCast(Me, System.ComponentModel.ISupportInitialize).EndInit()
            Me.Init()
        End If
    End Sub

    ''' <summary>
    ''' Hook for subclasses; runs once, after EndInit, outside design mode.
    ''' </summary>
    Public Overridable Sub Init()
    End Sub

    Public Property ResizeColumn() As Integer
        Get
            Return Me.meResizeColumn
        End Get
        Set(ByVal value As Integer)
            Me.meResizeColumn = value
            ' Reapplied at once so the new fill column takes effect on the columns that already
            ' exist.
            Me.SetColAutoSizeMode(Me.meResizeColumn, False)
        End Set
    End Property

    ''' <summary>
    ''' The column whose index equals colIdx gets Fill and every other column gets NotSet. A frozen
    ''' fill column is unfrozen and made read-only first. Example: with four columns and colIdx 2,
    ''' column 2 stretches over the space left by columns 0, 1 and 3. With colIdx -1 all columns
    ''' become NotSet. Does nothing while AutoResizeCols is off, unless bForce is True.
    ''' </summary>
    Private Sub SetColAutoSizeMode(ByVal colIdx As Integer, ByVal bForce As Boolean)
        If Me.AutoResizeCols Or bForce Then
            For Each tmpCol As DataGridViewColumn In Me.Columns
                If tmpCol.Index = colIdx Then
                    If tmpCol.Frozen = True Then
                        tmpCol.Frozen = False
                        tmpCol.ReadOnly = True
                    End If
                    tmpCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                Else
                    tmpCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.NotSet
                End If
            Next
        End If
    End Sub

    Public Property AutoResizeCols() As Boolean
        Get
            Return Me.meAutoResizeCols
        End Get
        Set(ByVal value As Boolean)
            Me.meAutoResizeCols = value
            ' Turning the option off forces every column back to NotSet. Turning it on changes
            ' nothing until ResizeColumn is set again or a column is added.
            If Me.meAutoResizeCols = False Then
                Me.SetColAutoSizeMode(-1, True)
            End If
        End Set
    End Property

    Public ReadOnly Property VScrollBarVisible() As Boolean
        Get
            Dim visibility As Boolean = False
            ' Visibility is judged by finding a visible VScrollBar among the child controls, not
            ' from any grid property.
            Dim scrl As VScrollBar = Me.GetVScrollBar
            If scrl IsNot Nothing Then
                visibility = True
            End If
            Return visibility
        End Get
    End Property

    Public ReadOnly Property HScrollBarVisible() As Boolean
        Get
            Dim visibility As Boolean = False
            Dim scrl As HScrollBar = Me.GetHScrollBar
            If scrl IsNot Nothing Then
                visibility = True
            End If
            Return visibility
        End Get
    End Property

    ''' <summary>
    ''' Scans the child controls and returns the last visible VScrollBar found, or Nothing when none
    ''' is visible.
    ''' </summary>
    Protected Function GetVScrollBar() As VScrollBar
        Dim vScroll As VScrollBar = Nothing
        For Each tmpControl As Control In Me.Controls
            If TypeOf (tmpControl) Is VScrollBar Then
                If tmpControl.Visible = True Then
                    vScroll = DirectCast(tmpControl, VScrollBar)
                End If
            End If
        Next
        Return vScroll
    End Function

    ''' <summary>
    ''' Same scan as GetVScrollBar, for the horizontal bar.
    ''' </summary>
    Protected Function GetHScrollBar() As HScrollBar
        Dim hScroll As HScrollBar = Nothing
        For Each tmpControl As Control In Me.Controls
            If TypeOf (tmpControl) Is HScrollBar Then
                If tmpControl.Visible = True Then
                    hScroll = DirectCast(tmpControl, HScrollBar)
                End If
            End If
        Next
        Return hScroll
    End Function

    Public Property BorderColor() As Color
        Get
            Return Me.meBorderColor
        End Get
        Set(ByVal value As Color)
            Me.meBorderColor = value
        End Set
    End Property

    ''' <summary>
    ''' Returns 0 when no vertical bar is visible, so a 0 cannot tell an empty range apart from a
    ''' missing bar.
    ''' </summary>
    Public ReadOnly Property ScrollMaximum() As Integer
        Get
            Dim scBar As VScrollBar = Me.GetVScrollBar
            Dim pos As Integer = 0
            If scBar IsNot Nothing Then
                pos = scBar.Maximum
            End If
            Return pos

        End Get
    End Property

    Public Property ScrollPosition() As Integer
        Get
            ' Returns 0 while no vertical bar is visible.
            Dim scBar As VScrollBar = Me.GetVScrollBar
            Dim pos As Integer = 0
            If scBar IsNot Nothing Then
                pos = scBar.Value
            End If
            Return pos
        End Get
        Set(ByVal value As Integer)
            ' Writes go straight to the bar's Value and are dropped while no vertical bar is
            ' visible. A value outside the bar's Minimum to Maximum range throws
            ' ArgumentOutOfRangeException.
            Dim scBar As VScrollBar = Me.GetVScrollBar
            If scBar IsNot Nothing Then
                scBar.Value = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Scrolls the first row whose Key equals memId to the top. Each row is cast to SipViewRow by
    ''' the loop, so the grid must only hold that row type. If no key matches, nothing happens. An
    ''' InvalidOperationException from the scroll is swallowed, which makes the call a no-op.
    ''' </summary>
    Public Sub ScrollToRowByKey(ByVal memId As Long)
        Try
            For Each tmpRow As SipViewRow In MyBase.Rows
                If tmpRow.Key = memId Then
                    MyBase.FirstDisplayedScrollingRowIndex = tmpRow.Index

                    Exit For
                End If
            Next
        Catch ex As InvalidOperationException
        End Try

    End Sub
    Public Sub ScrollToRow(ByVal idx As Integer)
        Try
            ' InvalidOperationException is swallowed; other exceptions, such as those from an
            ' index outside the row range, still reach the caller.
            MyBase.FirstDisplayedScrollingRowIndex = idx
        Catch ex As InvalidOperationException
        End Try
    End Sub

    Public Sub ScrollToEnd()
        If MyBase.Rows.Count > 0 Then
            ' Setting CurrentCell brings the last row into view and also makes it the current row.
            ' With zero rows nothing happens.
            MyBase.CurrentCell = MyBase.Rows(MyBase.Rows.Count - 1).Cells(0)
        End If
    End Sub

    ''' <summary>
    ''' Returns True for an index outside 0 to Columns.Count - 1 as well as for a hidden column.
    ''' </summary>
    Private Function ColumnIsNullOrHidden(ByVal colIdx As Integer) As Boolean
        Dim ret As Boolean = False
        If (colIdx < MyBase.Columns.Count) And (colIdx > -1) Then
            If MyBase.Columns(colIdx).Visible = False Then
                ret = True
            End If
        Else
            ret = True
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Sums the widths of visible columns only. GetMyRowBounds uses this total so the highlight
    ''' ends at the last column instead of the grid's right edge.
    ''' </summary>
    Private Function GetVisibleColumnWidth() As Integer
        Dim val As Integer = 0
        For Each tmpCol As DataGridViewColumn In MyBase.Columns
            If tmpCol.Visible Then
                val += tmpCol.Width
            End If
        Next
        Return val
    End Function

    Protected Overrides Sub OnGiveFeedback(ByVal gfbevent As System.Windows.Forms.GiveFeedbackEventArgs)
        ' GiveFeedback only fires while a drag is under way, so clearing the flag here stops
        ' further mouse moves from starting a second drag from the same press.
        Me.cellMDown = False
        MyBase.OnGiveFeedback(gfbevent)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        Me.cellMDown = False
    End Sub

    ''' <summary>
    ''' Fills row and cell through ByRef and returns True when p lies on a row. cell is left
    ''' untouched when the point is in a row but in no column. On the column header row (index -1),
    ''' or on any exception, it returns False and leaves both outputs unchanged.
    ''' </summary>
    Public Function GetFromPoint(ByVal p As Point, ByRef row As DataGridViewRow, ByRef cell As DataGridViewCell) As Boolean
        Dim val As Boolean = False
        Try
            Dim hTInfo As DataGridView.HitTestInfo = MyBase.HitTest(p.X, p.Y)
            If hTInfo Is Nothing Then
                val = False
            Else

                If hTInfo.RowIndex > -1 Then
                    row = MyBase.Rows(hTInfo.RowIndex)
                    If hTInfo.ColumnIndex > -1 Then
                        cell = row.Cells(hTInfo.ColumnIndex)
                    End If
                    val = True
                End If
            End If
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            val = False
        End Try
        Return val
    End Function

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim row As DataGridViewRow = Nothing
        Dim cell As DataGridViewCell = Nothing

        ' The snapshot is taken before the base handler runs, because pressing a row changes the
        ' selection to that single row. When the press lands on a row that is not selected, the
        ' list stays empty and the new single-row selection is what gets dragged.
        If Me.tmpSelList Is Nothing Then
            Me.tmpSelList = New ArrayList
        End If
        Me.tmpSelList.Clear()
        If Me.GetFromPoint(New Point(e.X, e.Y), row, cell) Then
            If row.Selected Then
                For Each tmpRow As DataGridViewRow In MyBase.SelectedRows
                    Me.tmpSelList.Add(tmpRow)
                Next
            End If
        End If
        MyBase.OnMouseDown(e)
    End Sub

    ''' <summary>
    ''' Only presses on data rows arm a drag; header presses are left to the header state tracking.
    ''' The stored position uses the event's coordinates, which are relative to the cell.
    ''' </summary>
    Private Sub Me_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles Me.CellMouseDown
        If e.RowIndex > -1 Then
            Me.cellMDown = True
            Me.cellMDownPos = New Point(e.X, e.Y)
        End If
    End Sub
    ''' <summary>
    ''' Moves the modifier-key listeners from the previous parent to the new one, so Control, Shift
    ''' and Alt are still tracked while the parent, not the grid, receives key events.
    ''' </summary>
    Private Sub SipSimpleView_ParentChanged(sender As Object, e As System.EventArgs) Handles Me.ParentChanged
        If MyBase.Parent IsNot Nothing Then
            If Me.meParent IsNot Nothing Then
                RemoveHandler Me.meParent.KeyDown, AddressOf Me.Me_KeyDown
                RemoveHandler Me.meParent.KeyUp, AddressOf Me.Me_KeyUp
            End If
            AddHandler MyBase.Parent.KeyDown, AddressOf Me.Me_KeyDown
            AddHandler MyBase.Parent.KeyUp, AddressOf Me.Me_KeyUp
            Me.meParent = MyBase.Parent
        End If
    End Sub

    ''' <summary>
    ''' Both KeyDown and KeyUp overwrite all three flags from the event, so the flags always show
    ''' the modifier state of the latest key event from the grid or its parent.
    ''' </summary>
    Private Sub Me_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Me.controlDown = e.Control
        Me.shiftDown = e.Shift
        Me.altDown = e.Alt
    End Sub

    Private Sub Me_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Me.controlDown = e.Control
        Me.shiftDown = e.Shift
        Me.altDown = e.Alt
    End Sub

    Private Sub Me_CellMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles Me.CellMouseMove
        Try
            If Me.cellMDown = True Then
                ' The absolute offsets from the press point are compared against 7 pixels. For
                ' example, a press at (10,5) and a move to (14,13) gives xDiff 4 and yDiff 8,
                ' which starts the drag.
                Dim xDiff As Integer = e.X - Me.cellMDownPos.X
                Dim yDiff As Integer = e.Y - Me.cellMDownPos.Y
                If xDiff < 0 Then
                    xDiff = 0 - xDiff
                End If
                If yDiff < 0 Then
                    yDiff = 0 - yDiff
                End If
                If (xDiff > 7 Or yDiff > 7) Then
                    If SelectedRows.Count > 0 Then
                        If Me.tmpSelList IsNot Nothing Then
                            ' Restores the multi-row selection that the mouse press collapsed, so
                            ' the clipboard content covers every row that was selected before the
                            ' press.
                            For Each tmpRow As DataGridViewRow In Me.tmpSelList
                                tmpRow.Selected = True
                            Next
                        End If
                        Dim data As DataObject = Me.GetClipboardContent
                        Dim dragDropEffects As DragDropEffects = DragDropEffects.All
                        RaiseEvent PreDragDrop(data, dragDropEffects, Me.controlDown, Me.shiftDown, Me.altDown)
                        If data IsNot Nothing Then
                            ' DoDragDrop does not return until the drop ends. OnGiveFeedback has
                            ' already cleared cellMDown by then, so later moves do not start a new
                            ' drag.
                            MyBase.DoDragDrop(data, dragDropEffects)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Public Overrides Function GetClipboardContent() As System.Windows.Forms.DataObject
        ' When copying is disabled, the copy mode is switched to EnableWithAutoHeaderText just for
        ' this call and then restored, so drag data can be built even on grids that block
        ' clipboard copy.
        Dim mode As DataGridViewClipboardCopyMode = MyBase.ClipboardCopyMode
        If mode = DataGridViewClipboardCopyMode.Disable Then
            MyBase.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithAutoHeaderText
        End If
        Dim dataObj As DataObject = MyBase.GetClipboardContent
        MyBase.ClipboardCopyMode = mode
        Return dataObj
    End Function


    Protected Overrides Sub OnCellClick(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        MyBase.OnCellClick(e)
        ' Header clicks (row -1) are ignored. A click on an editable checkbox cell flips its
        ' value; a Nothing value counts as False and becomes True. This is needed because the grid
        ' never enters edit mode by itself, so the checkbox would not toggle otherwise.
        If e.RowIndex > -1 Then
            If Me.AutomaticCheck = True Then
                Dim cell As DataGridViewCell = Me.Rows(e.RowIndex).Cells(e.ColumnIndex)
                If TypeOf (cell) Is DataGridViewCheckBoxCell Then
                    If cell.ReadOnly = False Then
                        If cell.Value Then
                            cell.Value = False
                        Else
                            cell.Value = True
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Protected Overrides Sub OnScroll(ByVal e As System.Windows.Forms.ScrollEventArgs)
        MyBase.OnScroll(e)
    End Sub

    Protected Overrides Sub OnCellMouseDown(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        MyBase.OnCellMouseDown(e)
        If e.RowIndex = -1 Then
            ' Header state goes to down on press, hover on release or move, and normal on click or
            ' leave. Header cells are painted from these values by DrawHeaderBackGround and
            ' DrawHeaderBorder.
            Me.HeaderMouseState(e.ColumnIndex) = Constants.MouseState.down
        End If
    End Sub

    Protected Overrides Sub OnCellMouseUp(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        MyBase.OnCellMouseUp(e)
        If e.RowIndex = -1 Then
            Me.HeaderMouseState(e.ColumnIndex) = Constants.MouseState.hover
        End If
    End Sub

    Protected Overrides Sub OnCellMouseClick(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        MyBase.OnCellMouseClick(e)
        If e.RowIndex = -1 Then
            Me.HeaderMouseState(e.ColumnIndex) = Constants.MouseState.normal
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub OnCellMouseMove(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        MyBase.OnCellMouseMove(e)
        If e.RowIndex = -1 Then
            Me.HeaderMouseState(e.ColumnIndex) = Constants.MouseState.hover
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub OnCellMouseLeave(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        MyBase.OnCellMouseLeave(e)
        If e.RowIndex = -1 Then
            Me.HeaderMouseState(e.ColumnIndex) = Constants.MouseState.normal
        End If
    End Sub

    ''' <summary>
    ''' Reads return normal for a column with no entry. Writes remove the entry before adding it,
    ''' because Hashtable.Add throws on a duplicate key.
    ''' </summary>
    Private Property HeaderMouseState(ByVal colIdx As Integer) As Constants.MouseState
        Get
            Dim val As Constants.MouseState
            If Me.headerMouseStateList.Item(colIdx) Is Nothing Then
                val = Constants.MouseState.normal
            Else
                val = CType(Me.headerMouseStateList.Item(colIdx), Constants.MouseState)
            End If
            Return val
        End Get
        Set(ByVal value As Constants.MouseState)
            Me.headerMouseStateList.Remove(colIdx)
            Me.headerMouseStateList.Add(colIdx, value)
        End Set
    End Property

    ''' <summary>
    ''' Insets the row by 1 pixel at the left and top and by 2 in height, and takes its width from
    ''' the visible columns. Example: row bounds (0,20,500,22) with visible columns of 100 and 150
    ''' give (1,21,250,20).
    ''' </summary>
    Private Function GetMyRowBounds(ByVal inRowBounds As Rectangle) As Rectangle
        Return New Rectangle(inRowBounds.X + 1, inRowBounds.Y + 1, Me.GetVisibleColumnWidth, inRowBounds.Height - 2)
    End Function

    ''' <summary>
    ''' Shrinks the header cell by 1 in width and 2 in height, so the outline, which a pen draws one
    ''' pixel past the given size, stays inside the cell. Example: (0,0,100,24) becomes (0,0,99,22).
    ''' </summary>
    Private Function GetMyCellBounds(ByVal inRowBounds As Rectangle) As Rectangle
        Return New Rectangle(inRowBounds.X, inRowBounds.Y, inRowBounds.Width - 1, inRowBounds.Height - 2)
    End Function

    Protected Overrides Sub OnRowPrePaint(ByVal e As System.Windows.Forms.DataGridViewRowPrePaintEventArgs)
        Dim selected As Boolean = False
        MyBase.OnRowPrePaint(e)
        ' The background part is removed from the default painting so the base grid does not paint
        ' over the plain fill and the highlight drawn below.
        e.PaintParts = e.PaintParts And (Not DataGridViewPaintParts.Background)
        Using bgBrush As New SolidBrush(Me.BackgroundColor)
            e.Graphics.FillRectangle(bgBrush, e.RowBounds)
        End Using
        If (e.State And DataGridViewElementStates.Selected) = DataGridViewElementStates.Selected Then
            selected = True
        End If
        ' The highlight is drawn before the cells paint, and the border in OnRowPostPaint is drawn
        ' after them, so the cell text sits between the two.
        Me.DrawRowBackGround(e.Graphics, Me.GetMyRowBounds(e.RowBounds), e.RowIndex, selected)
    End Sub

    Protected Overrides Sub OnRowPostPaint(ByVal e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs)
        MyBase.OnRowPostPaint(e)
        If (e.State And DataGridViewElementStates.Selected) = DataGridViewElementStates.Selected Then
            Me.DrawRowBorder(e.Graphics, Me.GetMyRowBounds(e.RowBounds))
        End If
    End Sub

    Protected Overrides Sub OnCellPainting(ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)
        MyBase.OnCellPainting(e)
        ' Only header cells (row -1) are drawn here. Handled = True stops the default header
        ' rendering, so this path paints the whole header: background, border, then content.
        If e.RowIndex = -1 Then
            Me.DrawHeaderBackGround(e.Graphics, e.ColumnIndex, e.CellBounds)
            Me.DrawHeaderBorder(e.Graphics, e.ColumnIndex, Me.GetMyCellBounds(e.CellBounds))
            e.PaintContent(e.CellBounds)
            e.Handled = True
        End If
    End Sub


    Private Sub SipSimpleView_ColumnAdded(sender As Object, e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles Me.ColumnAdded
        Me.SetColAutoSizeMode(Me.meResizeColumn, False)
    End Sub

#Region "Paint Functions"
    ''' <summary>
    ''' Draws a four-color fill through RectangleFiller only for selected rows. Unselected rows keep
    ''' the plain background fill from OnRowPrePaint.
    ''' </summary>
    Protected Overridable Sub DrawRowBackGround(ByVal g As Graphics, ByVal rowBounds As Rectangle, ByVal rowIndex As Integer, ByVal isSel As Boolean)
        If isSel Then

            Dim col1 As Color = Color.FromArgb(255, 255, 255, 240)
            Dim col2 As Color = Color.FromArgb(255, 255, 255, 215)
            Dim col3 As Color = Color.FromArgb(255, 255, 254, 175)
            Dim col4 As Color = Color.FromArgb(255, 252, 254, 160)
            RectangleFiller.FillRectangle(g, rowBounds, col1, col2, col3, col4)

        End If
    End Sub

    Protected Overridable Sub DrawRowBorder(ByVal g As Graphics, ByVal rowBounds As Rectangle)
        Using p As New Pen(Color.FromArgb(244, 225, 155))
            g.DrawRectangle(p, rowBounds)
        End Using
    End Sub

    ''' <summary>
    ''' The gradient colors come from the column's current header mouse state, so the header changes
    ''' look on hover and on press.
    ''' </summary>
    Protected Overridable Sub DrawHeaderBackGround(ByVal g As Graphics, ByVal colIdx As Integer, ByVal cellBounds As Rectangle)
        Dim mstate As Constants.MouseState = Me.HeaderMouseState(colIdx)
        Dim colTop1 As Color = Color.Transparent
        Dim colTop2 As Color = Color.Transparent
        Dim colBot1 As Color = Color.Transparent
        Dim colBot2 As Color = Color.Transparent
        colTop1 = Common.Controls.Constants.Colors.GetColor(Constants.Colors.ColorStyle.blue, mstate, True).Color1
        colTop2 = Common.Controls.Constants.Colors.GetColor(Constants.Colors.ColorStyle.blue, mstate, True).Color2
        colBot1 = Common.Controls.Constants.Colors.GetColor(Constants.Colors.ColorStyle.blue, mstate, False).Color1
        colBot2 = Common.Controls.Constants.Colors.GetColor(Constants.Colors.ColorStyle.blue, mstate, False).Color2
        RectangleFiller.FillRectangle(g, cellBounds, colTop1, colTop2, colBot1, colBot2)
    End Sub

    ''' <summary>
    ''' A pressed header gets two nested outlines, a hovered header gets one, and a normal header
    ''' gets none.
    ''' </summary>
    Protected Overridable Sub DrawHeaderBorder(ByVal g As Graphics, ByVal colIdx As Integer, ByVal cellBounds As Rectangle)
        If Me.HeaderMouseState(colIdx) = Constants.MouseState.down Then
            Using darkPen As New Pen(Color.FromArgb(132, 163, 187)), lightPen As New Pen(Color.FromArgb(170, 206, 225))
                g.DrawRectangle(darkPen, cellBounds)
                g.DrawRectangle(lightPen, cellBounds.Left + 1, cellBounds.Top + 1, cellBounds.Width - 2, cellBounds.Height - 2)
            End Using
        ElseIf Me.HeaderMouseState(colIdx) = Constants.MouseState.hover Then
            Using p As New Pen(Color.FromArgb(72, 215, 251))
                g.DrawRectangle(p, cellBounds)
            End Using
        End If
    End Sub
#End Region


End Class


Public Class SipSortArrowColumnHeaderCell
    Inherits DataGridViewColumnHeaderCell
    Private meWidth As Integer = 0
    Private meHeight As Integer = 0
    Private meLeft As Integer = 0
    Private meTop As Integer = 0
    Private meText As String = ""
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The base Paint is never called, so this method draws everything in the header cell: an
    ''' optional fill, the sort glyph and the text. The bounds and header text are cached in fields
    ''' for DrawText.
    ''' </summary>
    Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Integer, ByVal dataGridViewElementState As System.Windows.Forms.DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)
        If rowIndex <> -1 Then
            Common.Controls.RectangleFiller.FillRectangle(graphics, cellBounds)
        End If
        Me.meWidth = cellBounds.Width
        Me.meHeight = cellBounds.Height
        Me.meLeft = cellBounds.Left
        Me.meTop = cellBounds.Top
        Me.meText = Me.OwningColumn.HeaderText
        ' No sort order shows the unsorted image and Descending shows SortUpSorted. Any other
        ' order, which is Ascending, shows SortDownSorted. The glyph is placed 12 pixels from the
        ' right edge and 14 from the bottom.
        If MyBase.SortGlyphDirection = SortOrder.None Then
            graphics.DrawImage(My.Resources.SortDownUnsorted, meLeft + meWidth - 12, meTop + meHeight - 14)
        ElseIf MyBase.SortGlyphDirection = SortOrder.Descending Then
            graphics.DrawImage(My.Resources.SortUpSorted, meLeft + meWidth - 12, meTop + meHeight - 14)
        Else
            graphics.DrawImage(My.Resources.SortDownSorted, meLeft + meWidth - 12, meTop + meHeight - 14)
        End If
        Me.DrawText(graphics, cellBounds)
    End Sub

    ''' <summary>
    ''' Draws the cached header text 5 pixels from the left and centered vertically. Example: a cell
    ''' of height 24 with text measured at 15 high gives 12 - 8 (7.5 rounds to even), so the text
    ''' top is 4 pixels below the cell top. Empty or Nothing text draws nothing.
    ''' </summary>
    Protected Overridable Sub DrawText(ByVal g As System.Drawing.Graphics, ByVal inRect As System.Drawing.Rectangle)
        If meText IsNot Nothing AndAlso meText.Length <> 0 Then
            Dim meTextSize As System.Drawing.SizeF
            Using sf As New StringFormat(StringFormatFlags.NoWrap)
                meTextSize = g.MeasureString(Me.meText, Me.DataGridView.Font, CType(Me.Size, SizeF), sf, meText.Length, 1)
            End Using
            Dim cellWidth As Integer = inRect.Width
            Dim cellHeight As Integer = inRect.Height
            Dim textLeft As Integer = inRect.Left + 5
            Dim textTop As Integer = inRect.Top + CType(cellHeight / 2, Integer) - CType(meTextSize.Height / 2, Integer)
            Dim textColor As Color = Me.OwningColumn.DefaultCellStyle.ForeColor
            ' A color with alpha 0, such as an unset column foreground, falls back to the grid's
            ' ForeColor.
            If textColor.A = 0 Then
                textColor = Me.DataGridView.ForeColor
            End If
            Using brush As New SolidBrush(textColor)
                g.DrawString(Me.meText, Me.DataGridView.Font, brush, CType(textLeft, Single), CType(textTop, Single))
            End Using
        End If
    End Sub
End Class

Public Class DropDownListForSmartBox
    Inherits SipContextMenu
    Public Event BackSpaceDown()
    Public Event WndProcKeyDown(ByVal m As System.Windows.Forms.Message)

    ''' <summary>
    ''' The handle is created here rather than when the list first shows, so the WndProc override
    ''' receives messages from the start. Any failure here is reported and not thrown.
    ''' </summary>
    Public Sub New()
        Try
            Me.CreateHandle()
            Me.ShowImageMargin = False
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub
    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Message 257 with WParam 8 raises BackSpaceDown and is not passed to the base handler.
        ' Message 256 raises WndProcKeyDown with the message and then goes to the base handler.
        ' Every other message goes straight to the base handler.
        If m.WParam = 8 And m.Msg = 257 Then
            RaiseEvent BackSpaceDown()
        Else
            If m.Msg = 256 Then
                RaiseEvent WndProcKeyDown(m)
                MyBase.WndProc(m)
            Else
                MyBase.WndProc(m)
            End If
        End If
    End Sub


End Class

End Namespace
