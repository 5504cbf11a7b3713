' A scrollable, owner-drawn list in which each row is drawn as a set of cells, one per visible
' Column taken from a ColumnControlContainer. Derived classes supply the rows, the selection
' state, the preloading and the drop handling. Mouse and drag events go through at most one
' MouseAction at a time: it is started on a drag or drag-enter, fed positions in content
' coordinates, closed on release or drop, and aborted on leave. Scrolling, resizing and row
' reloads recompute the visible row and column range, preload values and repaint. Animations run
' their work on a background thread and are marshalled back to the UI thread when they finish.
' SetContainer must be called before anything sizes, scrolls or paints the control.
Imports System.Threading
Imports ModelInterfaces
Imports Common.Diagnostics
Public MustInherit Class ColumnControl
    Inherits UserControl

    Public MustOverride Sub InsertSelection(ByVal insertAtRow As Integer, ByVal insertPos As ModelInterfaces.InsertPos)
    Public MustOverride Function GetDropEffect(ByVal rowIdx As Integer, ByVal insertPos As ModelInterfaces.InsertPos, ByVal data As System.Windows.Forms.IDataObject) As System.Windows.Forms.DragDropEffects
    Public MustOverride Function InsertDropData(ByVal rowIdx As Integer, ByVal insertPos As ModelInterfaces.InsertPos, ByVal data As System.Windows.Forms.IDataObject) As System.Windows.Forms.DragDropEffects
    Public MustOverride Sub SortColumn(ByVal col As Column, ByVal sorting As SByte)
    Public MustOverride Sub Filter(ByVal colIdx As Integer, ByVal filter As String, ByVal maxlevel As Integer)

    ''' <summary>
    ''' Running animations. Each one adds itself here in AddAnimation and removes itself through
    ''' RemoveAnimation once its worker thread has finished.
    ''' </summary>
    Protected m_amimations As New List(Of ColumnControl.Animation)
    ''' <summary>
    ''' Set only between OnDragEnter and OnDragDrop or OnDragLeave, so that drag-over and drop can
    ''' ask the action for the current effect.
    ''' </summary>
    Protected m_selectDropDestMouseAction As SelectDropDestMouseAction

    Public Sub AddAnimation(ByVal a As Animation)
        m_amimations.Add(a)
        ' Init must run before StartAnimation, because it creates the overlay control that
        ' StartAnimation adds to this control.
        a.Init(Me)
        a.StartAnimation()
    End Sub
    Public Sub RemoveAnimation(ByVal a As Animation)
        m_amimations.Remove(a)

        ' Called on the UI thread from Animation.StopAnimation. With the default
        ' ReloadRowsAfterComplete of True, every finished animation refreshes the rows.
        If a.ReloadRowsAfterComplete Then
            ReloadRows()
        End If
    End Sub
    Public Sub CancelAllAnimations()
        ' Cancel only sets the flag that makes StopAnimation skip AfterWork. Worker threads keep
        ' running, and each one still calls StopAnimation and RemoveAnimation when it ends, even
        ' though the list has already been cleared.
        For Each a As Animation In m_amimations
            a.Cancel()
        Next
        m_amimations.Clear()
    End Sub
    Public Sub UpdateAnimations()
        For Each animation As Animation In m_amimations
            animation.Update()
        Next
    End Sub

    Public Function GetRowRect(ByVal rowIdx As Integer) As Rectangle
        ' Row rectangle in content coordinates. The space at the bottom of the row is left out of
        ' its height. Example with the defaults (padding 7, height 35, space 5): row 2 gives Y 77
        ' and height 30.
        Return New Rectangle(Padding.Left, Padding.Top + rowIdx * m_rowHeight, m_container.Columns.GetMaxX2 - Padding.Left, m_rowHeight - m_rowSpace)
    End Function
    Public Overridable Function GetCellRect(ByVal rowRect As Rectangle, ByVal col As Column, ByVal rowIdx As Integer) As Rectangle
        ' rowRect already holds the row's Y, so only the column's offset inside the row is added.
        Return New Rectangle(col.X1, rowRect.Y + col.Y1, col.RowWidth, col.RowHeight)
    End Function
    Public Overridable Function GetCellRect(ByVal rowIdx As Integer, ByVal col As Column) As Rectangle
        ' Gives the same rectangle as the overload above, with the row's Y computed here instead
        ' of taken from a row rectangle.
        Return New Rectangle(col.X1, Me.Padding.Top + m_rowHeight * rowIdx + col.Y1, col.RowWidth, col.RowHeight)
    End Function
    Public Overridable Function GetCellRect(ByVal rowIdx As Integer, ByVal colidx As Integer) As Rectangle
        Dim col As Column = m_container.Columns.GetColumn(colidx)
        If col Is Nothing Then
            ' Rectangle is a structure, so an unknown column index gives an empty rectangle at 0,0
            ' rather than a null.
            Return Nothing
        Else
            Return GetCellRect(rowIdx, col)
        End If
    End Function
    ''' <summary>
    ''' pos is in content coordinates. Above the top padding the row and column are -1, which the
    ''' callers take as no cell. Otherwise the remainder is the y offset
    ''' inside the row, which lets GetColumnIdx tell apart columns with different Y1. Example: y 90,
    ''' padding 7, row height 35 gives row 2, offset 13.
    ''' </summary>
    Private Sub GetCell(ByVal pos As Point, ByRef clickedRowIdx As Integer, ByRef clickedColIdx As Integer)
        Dim clickedY2 As Integer

        If pos.Y < Padding.Top Then
            clickedRowIdx = -1
            clickedColIdx = -1
        Else
            clickedRowIdx = Math.DivRem(pos.Y - Padding.Top, m_rowHeight, clickedY2)
            clickedColIdx = m_container.Columns.GetColumnIdx(pos.X, clickedY2)
        End If
    End Sub
    Public Function GetRowFromY(ByVal y As Integer) As Integer
        Dim clickedRowIdx As Integer
        Dim clickedY2 As Integer

        ' DivRem truncates toward zero, so a y up to one row height above the top padding still
        ' maps to row 0. There is no lower clamp.
        clickedRowIdx = Math.DivRem(y - Padding.Top, m_rowHeight, clickedY2)
        ' Positions past the last row clamp to the last row. Example: y 1000 with 10 rows gives
        ' (993 / 35) = 28, clamped to 9. With no rows the result is -1.
        If clickedRowIdx >= RowCount() Then
            clickedRowIdx = RowCount() - 1
        End If
        Return clickedRowIdx
    End Function

    Public Sub DrawInsertArrow(ByVal g As Graphics, ByVal rowIdx As Integer, ByVal pos As InsertPos, ByVal pt As Point)
        Dim targetRect As Rectangle
        ' parent outlines the whole visible client area, shifted by the scroll offset into the
        ' same content coordinates the painted rows use.
        If pos = InsertPos.parent Then
            targetRect = New Rectangle(0 - AutoScrollPosition.X, 0 - AutoScrollPosition.Y,
             Width - Padding.Horizontal, Height - Padding.Vertical)
        Else
            targetRect = GetRowRect(rowIdx)
            ' into outlines the whole row. before draws a 3-pixel strip at the top of the row, and
            ' any other position draws one at the bottom.
            If pos <> InsertPos.into Then
                If pos = InsertPos.before Then
                    targetRect = New Rectangle(targetRect.X, targetRect.Y, targetRect.Width, 3)
                Else
                    targetRect = New Rectangle(targetRect.X, targetRect.Bottom - 3, targetRect.Width, 3)
                End If
            End If
        End If
        g.DrawRectangle(Pens.YellowGreen, targetRect)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal drgevent As DragEventArgs)
        ' A drag that arrives while another mouse action is running is ignored, and its effect is
        ' left unchanged.
        If Not MouseActionInProgress Then
            ' Only the left-button flag is kept from earlier presses.
            m_mousedown = m_mousedown And MouseButtons.Left
            ' The cursor position is read from the screen and converted, first to client
            ' coordinates and then to content coordinates. AutoScrollPosition is zero or negative,
            ' so subtracting it adds the scroll offset.
            Dim pt As Point = PointToClient(MousePosition)
            pt = New Point(pt.X - AutoScrollPosition.X, pt.Y - AutoScrollPosition.Y)
            m_selectDropDestMouseAction = New SelectDropDestMouseAction(Me, pt, drgevent.Data)
            StartMouseAction(m_selectDropDestMouseAction)
            drgevent.Effect = m_selectDropDestMouseAction.GetEffect()
        End If
    End Sub
    Protected Overrides Sub OnDragOver(ByVal drgevent As DragEventArgs)
        If MouseActionInProgress Then
            Dim pt As Point = PointToClient(MousePosition)
            pt = New Point(pt.X - AutoScrollPosition.X, pt.Y - AutoScrollPosition.Y)
            m_mouseaction.SetMousePos(pt)
            ' The drop action re-evaluates the target under the cursor, and Windows is told the
            ' effect for the current position.
            drgevent.Effect = m_selectDropDestMouseAction.GetEffect()
            Redraw()
        End If
    End Sub
    Protected Overrides Sub OnDragDrop(ByVal drgevent As DragEventArgs)
        m_mousedown = MouseButtons.None
        ' The effect is read before CloseMouseAction, because CloseMouseAction clears
        ' m_mouseaction.
        drgevent.Effect = m_selectDropDestMouseAction.GetEffect()
        ' Close commits the drop action, while OnDragLeave aborts it instead.
        CloseMouseAction()
        m_selectDropDestMouseAction = Nothing
    End Sub
    Protected Overrides Sub OnDragLeave(ByVal e As EventArgs)
        AbortMouseAction()
        m_selectDropDestMouseAction = Nothing
    End Sub
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' And binds looser than =, so this reads as Control held together with KeyCode A.
        If e.Control And e.KeyCode = Keys.A Then
            SelectAll()
            e.Handled = True
        End If
        MyBase.OnKeyDown(e)
    End Sub
    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        ' Delete is handled on key up, while Ctrl+A is handled on key down.
        If e.KeyCode = Keys.Delete Then
            DeleteSelectedItems()
            e.Handled = True
        End If
        MyBase.OnKeyUp(e)
    End Sub
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
    End Sub

#Region "Mouseaction"
    Protected m_mousedown As MouseButtons
    Protected m_mousedownPos As Point
    Protected m_mouseaction As MouseAction
    Protected m_mouseOverRow As Integer
    Protected m_mouseOverCol As Integer

    Public Sub StartMouseAction(ByVal mouseAction As MouseAction)
        ' Only one mouse action may run at a time. Callers check MouseActionInProgress first, as
        ' OnDragEnter and OnMouseMove do.
        If MouseActionInProgress Then
            Throw New Exception("theres already an other mouseaction in progress")
        Else
            ' Hover highlighting is cleared while an action runs, because OnMouseMove stops
            ' tracking the hovered cell until the action ends.
            m_mouseOverRow = -1
            m_mouseOverCol = -1
            m_mouseaction = mouseAction
            Redraw()
        End If
    End Sub
    Public ReadOnly Property MouseActionInProgress() As Boolean
        Get
            If m_mouseaction Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property
    ''' <summary>
    ''' Abort and Close differ only in which method of the action they call. Both clear the action,
    ''' repaint and reset the cursor.
    ''' </summary>
    Public Sub AbortMouseAction()
        If MouseActionInProgress() Then
            m_mouseaction.Abort()
            m_mouseaction = Nothing
            Redraw()
            Cursor = Cursors.Default
        End If
    End Sub
    Public Sub CloseMouseAction()
        If MouseActionInProgress() Then
            m_mouseaction.Close()
            m_mouseaction = Nothing
            Redraw()
            Cursor = Cursors.Default
        End If
    End Sub
    Protected Sub PaintMouseAction(ByVal g As Graphics)
        If m_mouseaction IsNot Nothing Then m_mouseaction.Draw(g)
    End Sub
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        Try
            Dim clickedRowIdx As Integer
            Dim clickedColIdx As Integer
            Dim mousepos As Point

            ' Buttons are accumulated as flags, and OnMouseUp removes them again.
            m_mousedown = m_mousedown Or e.Button
            ' Kept in client coordinates. OnMouseMove measures the drag distance against this
            ' point and converts it to content coordinates when it starts an action.
            m_mousedownPos = e.Location
            If e.X >= 0 AndAlso e.X <= Width Then
                If e.Y >= 0 AndAlso e.Y <= Height Then
                    mousepos = New System.Drawing.Point(e.X - AutoScrollPosition.X, e.Y - AutoScrollPosition.Y)
                    GetCell(mousepos, clickedRowIdx, clickedColIdx)
                    ' Clicks below the computed visible range are ignored. A click above the top
                    ' padding gives row -1 and still passes this check.
                    If clickedRowIdx <= m_lastVisibleRowIdx Then

                        ' A column that consumes the click, for example an editable cell, prevents
                        ' the selection from changing.
                        If HandleCellClick(mousepos, e.Button, clickedRowIdx, clickedColIdx) Then
                            Redraw()
                        Else
                            If clickedColIdx > -1 AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
                                ' ModifierKeys must equal a single key exactly, so Ctrl+Shift
                                ' matches none of these branches.
                                If ModifierKeys = Keys.Control Then
                                    'control: add/remove
                                    SetRowSelected(clickedRowIdx, Not GetRowIsSelected(clickedRowIdx))
                                    m_lastSelectedRow = clickedRowIdx
                                End If
                                ' Shift selects from the anchor to the clicked row and then drops
                                ' the anchor, so the next Shift-click needs a fresh anchor.
                                ' m_lastSelectedRow starts at 0 until something sets it.
                                If ModifierKeys = Keys.Shift And m_lastSelectedRow > -1 Then
                                    SelectRange(clickedRowIdx, m_lastSelectedRow)
                                    m_lastSelectedRow = -1
                                End If
                                ' Clicking a row that is already selected leaves the selection
                                ' alone, so that a following drag in OnMouseMove can move all the
                                ' selected rows.
                                If ModifierKeys = Keys.None And Not GetRowIsSelected(clickedRowIdx) Then
                                    'no modifier: select only this
                                    ClearSelection()
                                    SetRowSelected(clickedRowIdx, True)
                                    m_lastSelectedRow = clickedRowIdx
                                End If
                                Redraw()
                            End If
                        End If

                    End If
                End If
            End If

        Catch ex As Exception
            'unexpected error
            ErrorReporting.ReportError(ex)
        End Try

        ' The base handler runs even after a reported error, so MouseDown subscribers are still
        ' notified.
        MyBase.OnMouseDown(e)
    End Sub
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        ' A move outside the client area can still arrive while a button is held. It ends any
        ' running action and hands over to the derived DragSelected.
        If e.X < 0 OrElse Width < e.X OrElse e.Y < 0 OrElse Height < e.Y Then
            AbortMouseAction()
            DragSelected()
            Exit Sub
        Else
            Dim pt As Point = AutoScrollPosition
            Dim mousepos As New Point(e.X - pt.X, e.Y - AutoScrollPosition.Y)
            Dim clickedRowIdx As Integer
            Dim clickedColIdx As Integer

            GetCell(mousepos, clickedRowIdx, clickedColIdx)
            If MouseActionInProgress() Then
                m_mouseaction.SetMousePos(mousepos)
                Redraw()
            Else
                ' Hover tracking applies only while no action is running.
                If clickedRowIdx <> m_mouseOverRow OrElse m_mouseOverCol <> clickedColIdx Then
                    'dont redraw if we are over the same cell
                    m_mouseOverRow = clickedRowIdx
                    m_mouseOverCol = clickedColIdx
                    Redraw()
                End If

                ' The action is chosen by the cell under the press point, not the current point,
                ' so a fast drag still starts from the row that was pressed.
                If IsMouseButtonPressed(MouseButtons.Left) Then
                    mousepos = New Point(m_mousedownPos.X - AutoScrollPosition.X, m_mousedownPos.Y - AutoScrollPosition.Y) 'dont take actual mousepos, take mousedown creating the mouseaction
                    GetCell(mousepos, clickedRowIdx, clickedColIdx)
                    ' Both points are in client coordinates here, and a move of more than 10
                    ' pixels on either axis starts the action. Once it has started,
                    ' MouseActionInProgress keeps this branch from running again.
                    If HasLeftDragRectange(e.Location) Then
                        ' Pressing on a selected cell starts reordering of the selection. Pressing
                        ' anywhere else starts rubber-band selection.
                        If clickedColIdx > -1 AndAlso GetRowIsSelected(clickedRowIdx) Then
                            StartMouseAction(New ChangeOrderMouseAction(Me, New Point(m_mousedownPos.X - AutoScrollPosition.X, m_mousedownPos.Y - AutoScrollPosition.Y), clickedRowIdx))
                        Else
                            StartMouseAction(New DragRectangleMouseAction(Me, New Point(m_mousedownPos.X - AutoScrollPosition.X, m_mousedownPos.Y - AutoScrollPosition.Y)))
                        End If
                    End If
                End If
            End If
        End If
        MyBase.OnMouseMove(e)
    End Sub
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        ' Only the released button's flag is cleared, so other held buttons stay recorded.
        m_mousedown = m_mousedown And Not e.Button
        If MouseActionInProgress() Then
            ' Releasing commits the running action. In that case the base handler, and so the
            ' MouseUp event, is skipped.
            CloseMouseAction()
        Else
            MyBase.OnMouseUp(e)
        End If
    End Sub
    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        m_mousedown = MouseButtons.None
        ' Only the hovered row is reset. The hovered column keeps its last value.
        If m_mouseOverRow > -1 Then
            m_mouseOverRow = -1
            Invalidate()
        End If
        MyBase.OnMouseLeave(e)
        AbortMouseAction()
    End Sub
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        Dim mousepos As New Point(e.X - AutoScrollPosition.X, e.Y - AutoScrollPosition.Y)
        Dim clickedRowIdx As Integer
        Dim clickedColIdx As Integer

        GetCell(mousepos, clickedRowIdx, clickedColIdx)

        ' Row and column can be -1 when the double click falls above the top padding or outside
        ' every column.
        onCellDoubleClick(clickedRowIdx, clickedColIdx)
        MyBase.OnMouseDoubleClick(e)
    End Sub
    Protected Overridable Sub onDragRectangle()

    End Sub
    ''' <summary>
    ''' Only the vertical extent is used, in content coordinates. Example: top 50 and bottom 120
    ''' give rows (43 / 35) = 1 to (113 / 35) = 3. The range replaces the current selection.
    ''' </summary>
    Public Sub SelectItemsFromRectangle(ByVal rectangle As System.Drawing.Rectangle)
        Dim firstRowIdx As Integer
        Dim lastRowIdx As Integer

        firstRowIdx = GetRowFromY(rectangle.Top)
        lastRowIdx = GetRowFromY(rectangle.Bottom)
        SelectRange(firstRowIdx, lastRowIdx)
    End Sub
    Private Function IsMouseButtonPressed(ByVal mouseButton As MouseButtons) As Boolean
        ' True only if every bit of mouseButton is recorded as held.
        Return (m_mousedown And mouseButton) = mouseButton
    End Function
    Protected Function HasLeftDragRectange(ByVal pt As Point) As Boolean
        If Math.Abs(m_mousedownPos.X - pt.X) > 10 OrElse Math.Abs(m_mousedownPos.Y - pt.Y) > 10 Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

    Protected m_rowHeight As Integer
    ''' <summary>
    ''' Read in the constructor. An override therefore runs before the derived class's own
    ''' constructor body, so it must not depend on derived fields.
    ''' </summary>
    Protected Overridable ReadOnly Property DefaultRowHeight()
        Get
            Return 35
        End Get
    End Property
    Protected m_rowSpace As Integer
    Protected Overridable ReadOnly Property DefaultRowSpace()
        Get
            Return 5
        End Get
    End Property
    Protected m_scale As Single
    ''' <summary>
    ''' Set by CalculateVisible. OnPaint draws rows first to last, and OnMouseDown ignores clicks
    ''' below the last. The last index is not limited by RowCount.
    ''' </summary>
    Protected m_firstVisibleRowIdx As Integer
    Protected m_lastVisibleRowIdx As Integer

    Protected m_container As ColumnControlContainer
    Protected m_design As RowDesign
    ''' <summary>
    ''' Anchor for Shift-click ranges. -1 means there is no anchor.
    ''' </summary>
    Protected m_lastSelectedRow As Integer

    Protected MustOverride Sub PreloadValues()
    Protected MustOverride Function RowCount() As Integer
    Protected MustOverride Function GetValueObj(ByVal rowIdx As Integer) As IGetValue
    Protected MustOverride Function GetRowIsEnabled(ByVal rowIdx As Integer) As Boolean
    Protected MustOverride Function GetRowIsSelected(ByVal rowIdx As Integer) As Boolean
    Protected MustOverride Sub SetRowSelected(ByVal rowIdx As Integer, ByVal isSelected As Boolean)
    Protected Overridable Sub SelectRange(ByVal firstRowIdx As Integer, ByVal lastRowIdx As Integer)
        ClearSelection()
        ' Inclusive and independent of argument order. Example: SelectRange(5, 2) clears the
        ' selection, then selects rows 2, 3, 4 and 5.
        For rowIdx As Integer = Math.Min(firstRowIdx, lastRowIdx) To Math.Max(firstRowIdx, lastRowIdx)
            SetRowSelected(rowIdx, True)
        Next
    End Sub
    Protected MustOverride Sub ClearSelection()
    Protected MustOverride Sub SelectAll()
    Public MustOverride Sub DragSelected()
    Public MustOverride Sub DeleteSelectedItems()
    Protected MustOverride Sub DeleteItem(ByVal rowIdx As Integer)
    Protected MustOverride Sub InsertItem(ByVal rowIdx As Integer, ByVal pos As InsertPos)
    Public Event ItemsDragged(ByVal sender As Object, ByVal args As System.EventArgs)
    Protected Overridable Sub onItemsDrag()
        RaiseEvent ItemsDragged(Me, New EventArgs)
    End Sub

    Protected Overridable Function HandleCellClick(ByVal clickPos As Point, ByVal mouseButtons As MouseButtons, ByVal clickedRowIdx As Integer, ByVal clickedColIdx As Integer) As Boolean
        Dim col As Column = m_container.Columns.GetColumn(clickedColIdx)
        ' Returns True only when the column exists and reports that it handled the click.
        ' OnMouseDown then skips selection and repaints.
        Return col IsNot Nothing AndAlso col.HandleCellClick(clickPos, mouseButtons, clickedRowIdx, GetValueObj(clickedRowIdx))
    End Function

    Protected Overridable Sub onCellDoubleClick(ByVal clickedRowIdx As Integer, ByVal clickedColIdx As Integer)

    End Sub

    Public Sub Redraw()
        ' Only invalidates. Painting happens later in OnPaint, so repeated calls within one event
        ' cost a single repaint.
        Invalidate()
    End Sub
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(e)
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics

        ' After this translation everything below draws in content coordinates, which match
        ' GetRowRect, GetCellRect and the mouse positions held by actions.
        g.TranslateTransform(AutoScrollPosition.X, AutoScrollPosition.Y)
        For rowIdx As Integer = m_firstVisibleRowIdx To m_lastVisibleRowIdx
            Dim rowRect As Rectangle = GetRowRect(rowIdx)
            Dim enabled As Boolean = GetRowIsEnabled(rowIdx)
            ' A failure anywhere in a row is reported, and that row is redrawn with the error
            ' background, so the other rows still paint.
            Try
                m_design.DrawRowBackGround(g, rowIdx, rowRect, GetRowStatus(rowIdx), enabled)
                For Each col As Column In m_container.Columns.GetVisibleColumns
                    col.CellDesign.DrawCellValue(g, GetValueObj(rowIdx), col, GetCellRect(rowRect, col, rowIdx), GetCellStatus(rowIdx, col.Index), enabled)
                Next
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
                m_design.DrawRowBackGroundError(g, rowIdx, rowRect, GetRowStatus(rowIdx))
            End Try
        Next

        ' Each overlay is painted inside its own error guard, so a failing action drawing still
        ' lets DoAdditionalPainting run.
        Try
            PaintMouseAction(g)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try

        Try
            DoAdditionalPainting(g)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Flags are added, which equals Or because each is added at most once. mousedown is set
    ''' only together with mouseover, for any held button.
    ''' </summary>
    Public Function GetRowStatus(ByVal rowIdx As Integer) As CellStatus
        Dim cellstatus As CellStatus = CellStatus.none
        If GetRowIsSelected(rowIdx) Then cellstatus += CellStatus.selected
        If m_mouseOverRow = rowIdx Then
            cellstatus += CellStatus.mouseover
            If m_mousedown > 0 Then cellstatus += CellStatus.mousedown
        End If
        Return cellstatus
    End Function
    ''' <summary>
    ''' Works like GetRowStatus, except that mouseover and mousedown are set only for the single
    ''' hovered cell, not the whole row.
    ''' </summary>
    Public Function GetCellStatus(ByVal rowIdx As Integer, ByVal colIdx As Integer) As CellStatus
        Dim cellstatus As CellStatus = CellStatus.none
        If GetRowIsSelected(rowIdx) Then cellstatus += CellStatus.selected
        If m_mouseOverRow = rowIdx AndAlso m_mouseOverCol = colIdx Then
            cellstatus += CellStatus.mouseover
            If m_mousedown > 0 Then cellstatus += CellStatus.mousedown
        End If
        Return cellstatus
    End Function

    Protected Overridable Sub DoAdditionalPainting(ByVal g As Graphics)

    End Sub

    Sub New()
        ' Together with the next three styles this gives flicker-free, fully owner-drawn painting
        ' that repaints on every resize.
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.ResizeRedraw, True)
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        AutoScroll = True
        Padding = New Padding(7)
        m_rowHeight = DefaultRowHeight()
        m_rowSpace = DefaultRowSpace()
        ' CreateRowDesign is called from the base constructor, so the derived override runs before
        ' the derived constructor body.
        m_design = CreateRowDesign()
    End Sub
    Protected MustOverride Function CreateRowDesign() As RowDesign
    ''' <summary>
    ''' Must be called before the control is sized, scrolled or painted, since SetContentSize,
    ''' CalculateVisible, GetRowRect and OnScroll all read m_container.
    ''' </summary>
    Public Sub SetContainer(ByVal container As ColumnControlContainer)
        m_container = container
    End Sub

    Public Property RowHeight() As Integer
        Get
            Return m_rowHeight
        End Get
        Set(ByVal value As Integer)
            m_rowHeight = value
            ' Cells may be at most the row height minus the spacing. Example: height 40 with space
            ' 5 caps cells at 35.
            m_container.Columns.SetMaxRowHeight(m_rowHeight - m_rowSpace)
            SetContentSize()
        End Set
    End Property
    Public Property RowSpace() As Integer
        Get
            Return m_rowSpace
        End Get
        Set(ByVal value As Integer)
            m_rowSpace = value
            ' Content size depends only on the row height, so unlike RowHeight this setter does
            ' not resize the content.
            m_container.Columns.SetMaxRowHeight(m_rowHeight - m_rowSpace)
        End Set
    End Property
    Public Sub InitModel()
        SetContentSize()

    End Sub

#Region "size"
    Public Sub OnColumnAdded(ByVal col As Column)
        CalculateVisible()
        PreloadValues()
        SetContentSize()
        Redraw()
    End Sub
    Protected Sub SetContentSize()
        ' Example: 10 rows at 35 plus padding 7 on both sides give a content height of 364.
        Dim y2 As Integer = RowCount() * m_rowHeight + Padding.Vertical
        Dim x2 As Integer = Me.Padding.Horizontal + m_container.Columns.GetMaxX2
        AutoScrollMinSize = New Size(x2, y2)
        ' When the content shrinks below the current scroll offset, the position is moved back.
        ' The other axis is passed as 0 in that same call.
        If 0 - AutoScrollPosition.X > x2 Then
            AutoScrollPosition = New Point(x2 + AutoScrollPosition.X, 0)
        End If
        If 0 - AutoScrollPosition.Y > y2 Then
            AutoScrollPosition = New Point(0, y2 + AutoScrollPosition.Y)
        End If
    End Sub
    Public Sub ReloadColumns()
        SetContentSize()
    End Sub

#End Region

#Region "scroll and resize triggers CalculateVisible and Preload"
    Protected Sub AfterScroll()
        ' CalculateVisible runs first, so the following steps and the next paint use the new row
        ' range and visible columns.
        CalculateVisible()
        PreloadValues()
        Redraw()
    End Sub
    Private Sub AfterResize()
        CalculateVisible()
        PreloadValues()
        Redraw()
    End Sub

    Protected Overrides Sub OnScroll(ByVal se As ScrollEventArgs)
        MyBase.OnScroll(se)
        ' Only horizontal scroll bar moves are passed to the container. The mouse wheel below
        ' scrolls vertically and skips this.
        m_container.SetScrollXPos(AutoScrollPosition.X)
        AfterScroll()
    End Sub
    Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
        MyBase.OnMouseWheel(e)
        AfterScroll()
    End Sub

    Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
        MyBase.OnSizeChanged(e)
        AfterResize()
    End Sub
    Public Sub ReloadRows()
        ' The content size is updated first, because the row count may have changed. Animations
        ' then get an Update call before the visible range is recomputed.
        SetContentSize()
        UpdateAnimations()
        CalculateVisible()
        PreloadValues()
        Redraw()
    End Sub

#End Region

    Protected Overridable Sub CalculateVisible()
        Dim z As Integer
        Dim n As Integer
        ' First row whose band is at or below the scroll offset, floored at 0. Example: scroll 100
        ' gives (93 / 35) = 2.
        n = Math.DivRem(-AutoScrollPosition.Y - Padding.Top, m_rowHeight, z)
        If n < 0 Then n = 0
        m_firstVisibleRowIdx = n

        ' Padding is not subtracted and one row is added, so a partly visible row at the bottom is
        ' included. Example: scroll 100 and height 200 give 300 / 35 + 1 = 9.
        n = Math.DivRem(-AutoScrollPosition.Y + Height, m_rowHeight, z)
        n += 1
        m_lastVisibleRowIdx = n

        m_container.Columns.SetVisibleColumns(-AutoScrollPosition.X, -AutoScrollPosition.X + Width)
    End Sub
    Public Sub ScrollToRow(ByVal rowIdx As Integer)
        ' Rows already inside the visible range keep the current scroll position.
        If m_firstVisibleRowIdx > rowIdx OrElse rowIdx > m_lastVisibleRowIdx Then
            ' Puts the row's top edge at the top of the view and resets horizontal scrolling.
            ' Example: row 10 gives Y 357.
            AutoScrollPosition = New Point(0, rowIdx * RowHeight + Padding.Top)
            CalculateVisible()
        End If
        PreloadValues()
        Redraw()
    End Sub
#Region "Animation"
    ''' <summary>
    ''' A unit of background work shown through an overlay control. The order is Init, then
    ''' StartAnimation, then DoWork on a worker thread, then StopAnimation on the UI thread, which
    ''' calls RemoveAnimation.
    ''' </summary>
    Public MustInherit Class Animation
        Public m_container As ColumnControl
        Protected m_ctrl As SimpleAnimation
        Public Sub Init(ByVal container As ColumnControl)
            m_container = container
            ' An override of GetAnimationControl must return a SimpleAnimation or a derived type,
            ' or DirectCast throws here.
            m_ctrl = DirectCast(GetAnimationControl(), SimpleAnimation)
        End Sub
        Public Sub SetControlPos(ByVal rect As Rectangle)
            m_ctrl.SetBounds(rect.X, rect.Y, rect.Width, rect.Height)
        End Sub
        Protected Overridable Function GetAnimationControl() As Control
            Return New SimpleAnimation
        End Function

        Public Sub StartAnimation()
            m_container.Controls.Add(m_ctrl)
            m_ctrl.StartAnimation()
            ' Reset before the thread starts, so a cancel is only recorded once the work is
            ' running.
            m_canceled = False
            m_thread = New Thread(AddressOf StartWork)
            m_thread.Start()
        End Sub
        Public Sub StopAnimation()
            m_ctrl.StopAnimation()
            m_container.Controls.Remove(m_ctrl)
            ' A cancelled animation still removes its control and itself, but skips its completion
            ' work.
            If m_canceled = False Then AfterWork()
            m_container.RemoveAnimation(Me)
        End Sub
        Protected m_canceled As Boolean
        Protected m_thread As Thread
        Public Delegate Sub StopAnimationDelegate()
        Private Sub StartWork()
            Try
                ' DoWork runs on the worker thread and must not touch controls directly. It can
                ' read m_canceled to stop early.
                DoWork()
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
            End Try
            If m_container.InvokeRequired Then
                ' Invoke blocks the worker until StopAnimation has finished on the UI thread.
                m_container.Invoke(New StopAnimationDelegate(AddressOf StopAnimation))
            Else
                StopAnimation()
            End If
        End Sub
        Protected MustOverride Sub DoWork()
        Protected Overridable Sub AfterWork()

        End Sub
        Public Sub Cancel()
            ' Read by StopAnimation and available to DoWork. It does not stop the thread.
            m_canceled = True
        End Sub
        ''' <summary>
        ''' Called from ReloadRows for each running animation, for example to move its overlay with
        ''' SetControlPos.
        ''' </summary>
        Public Overridable Sub Update()

        End Sub

        Public Overridable ReadOnly Property ReloadRowsAfterComplete As Boolean
            Get
                Return True
            End Get
        End Property
    End Class
#End Region

End Class
