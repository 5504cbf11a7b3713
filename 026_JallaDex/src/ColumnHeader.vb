''' <summary>
''' Draws the column titles for its container and turns mouse input on them into sorting, resizing
''' and reordering. Mouse X is moved into column coordinates by subtracting m_ScrollOffsetx, and
''' OnPaint translates drawing by the same offset, so hit tests, painting and the active MouseAction
''' share one coordinate space. At most one MouseAction runs at a time: a press on a resize zone
''' starts a resize, and a left-button drag past 10 px starts a reorder. Moves feed the action
''' positions, a release commits it through Close, and leaving the control drops it through Abort. A
''' release with no action running counts as a click and asks the container to cycle that column's
''' sort.
''' </summary>
Public Class ColumnHeader
    Inherits UserControl

    Protected m_mouseAction As MouseAction
    ''' <summary>
    ''' Bit mask of the buttons currently held, set on press and cleared one button at a time on
    ''' release.
    ''' </summary>
    Protected m_mousedown As MouseButtons
    Protected m_mousedownPos As Point
    ''' <summary>
    ''' Index of the hovered column, or -1 for none. It changes only while no button is held, so a
    ''' release reports the column that was hovered when the press began.
    ''' </summary>
    Protected m_mouseOverCol As Integer
    Protected m_container As ColumnControlContainer
    Protected m_design As HeaderCellDesign
    ''' <summary>
    ''' Horizontal scroll offset in pixels. It is subtracted from mouse X and added as a paint
    ''' translation.
    ''' </summary>
    Protected m_ScrollOffsetx As Integer

    ReadOnly Property MouseActionInProgress() As Boolean
        Get
            Return Not m_mouseAction Is Nothing
        End Get
    End Property

    ''' <summary>
    ''' Both callers in this class start an action only when none is running, so the throw applies
    ''' to other callers.
    ''' </summary>
    Sub StartMouseAction(ByVal mouseAction As MouseAction)
        If MouseActionInProgress Then
            Throw New Exception("theres already an other mouseaction in progress")
        End If
        m_mouseAction = mouseAction
        Redraw()
    End Sub

    ''' <summary>
    ''' The action commits through Close before the field is cleared and the cursor restored. The
    ''' method does nothing when no action is running.
    ''' </summary>
    Sub CompleteMouseAction()
        If Not MouseActionInProgress Then
            Return
        End If
        m_mouseAction.Close()
        m_mouseAction = Nothing
        Redraw()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Works like CompleteMouseAction but discards the action through Abort.
    ''' </summary>
    Sub AbortMouseAction()
        If Not MouseActionInProgress Then
            Return
        End If
        m_mouseAction.Abort()
        m_mouseAction = Nothing
        Redraw()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' A press inside a column's resize zone starts a resize at once, with the press X in column
    ''' coordinates. Elsewhere the press is only recorded, and a reorder may begin later in
    ''' OnMouseMove.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        m_mousedown = m_mousedown Or e.Button
        m_mousedownPos = e.Location
        Dim mouseClickColIdx As Integer = m_container.Columns.GetColumnIndexFromX(e.Location.X - m_ScrollOffsetx)
        Dim idx As Integer
        If mouseClickColIdx > -1 Then
            idx = m_container.Columns.GetColResizeIdx(e.Location.X - m_ScrollOffsetx, mouseClickColIdx)
            If idx > -1 AndAlso Not MouseActionInProgress Then
                StartMouseAction(New ResizeColumnMouseAction(m_container, idx, e.Location.X - m_ScrollOffsetx))
            End If
        End If
        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)

        ' While an action runs, X is shifted into column coordinates and Y passed unchanged. The
        ' header then repaints so the action can draw its feedback.
        If MouseActionInProgress Then
            m_mouseAction.SetMousePos(New Point(e.Location.X - m_ScrollOffsetx, e.Location.Y))
            Redraw()
        Else
            Dim mouseOverColumn As Integer = m_container.Columns.GetColumnIndexFromX(e.Location.X - m_ScrollOffsetx)
            ' With no button held, only the hover and the cursor change. The header redraws when
            ' the hovered column changes and shows the split cursor over a resize zone.
            If m_mousedown = Windows.Forms.MouseButtons.None Then
                If m_mouseOverCol <> mouseOverColumn Then
                    m_mouseOverCol = mouseOverColumn
                    Redraw()
                End If
                If mouseOverColumn > -1 Then
                    If m_container.Columns.GetColResizeIdx(e.Location.X - m_ScrollOffsetx, mouseOverColumn) > -1 Then
                        Cursor = Cursors.VSplit
                    Else
                        Cursor = Cursors.Default
                    End If
                Else
                    Cursor = Cursors.Default
                End If
            Else
                If IsMouseButtonPressed(Windows.Forms.MouseButtons.Left) Then
                    ' A reorder starts once the left-button drag passes 10 px on either axis. It
                    ' takes the column under the press position.
                    If HasLeftDragRectange(e.Location) Then
                        Dim pressedColumn As Integer = m_container.Columns.GetColumnIndexFromX(m_mousedownPos.X - m_ScrollOffsetx)
                        If pressedColumn > -1 Then
                            StartMouseAction(New ReorderColumnMouseAction(Me, pressedColumn))
                        End If
                    End If
                End If
            End If
        End If

        MyBase.OnMouseMove(e)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Only the released button is cleared, so if two buttons were held the other stays set.
        ' Resetting the press point makes it (0,0), because Point is a structure.
        m_mousedown = m_mousedown And Not e.Button
        m_mousedownPos = Nothing
        ' With no action running, any button released over a hovered column counts as a header
        ' click. A finished resize or reorder does not sort.
        If Not MouseActionInProgress Then
            If m_mouseOverCol > -1 Then
                m_container.onColumnHeaderClicked(m_mouseOverCol)
            End If
            Redraw()
        Else
            CompleteMouseAction()
        End If

        MyBase.OnMouseUp(e)
    End Sub
    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        If m_mouseOverCol > -1 Then
            m_mouseOverCol = -1
            Redraw()
        End If

        ' Leaving the control discards any running action, so a drag that exits the header commits
        ' nothing.
        AbortMouseAction()
        MyBase.OnMouseLeave(e)
    End Sub

    Private Function IsMouseButtonPressed(ByVal mouseButton As MouseButtons) As Boolean
        ' Every bit of mouseButton must be held. With Left and Right held, asking for Left gives
        ' True.
        Return (m_mousedown And mouseButton) = mouseButton
    End Function

    Protected Function HasLeftDragRectange(ByVal pt As Point) As Boolean
        ' Movement past 10 px on either axis counts. Example: a press at (100,5) and a pointer at
        ' (111,5) give True; a pointer at (110,15) gives False.
        If Math.Abs(m_mousedownPos.X - pt.X) > 10 OrElse Math.Abs(m_mousedownPos.Y - pt.Y) > 10 Then
            Return True
        End If
        Return False
    End Function


    Private Sub PaintMouseAction(ByVal g As Graphics)
        If MouseActionInProgress Then
            m_mouseAction.Draw(g)
        End If
    End Sub

    Public Function GetColumn(ByVal colIdx As Integer) As Column
        Return m_container.Columns.GetColumn(colIdx)
    End Function

    Public Sub SetColumnToIdx(ByVal selectedColumnIdx As Integer, ByVal insertIdx As Integer, ByVal insertbefore As Boolean)
        m_container.Columns.SetColumnToIdx(selectedColumnIdx, insertIdx, insertbefore)
    End Sub

    Public Function HasColumn(ByVal colIdx As Integer) As Boolean
        Return m_container.Columns.HasColumn(colIdx)
    End Function

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(e)
        ' Each background spans its cell's full height inside the padding. Any exception in this
        ' pass is swallowed, so the foreground pass still runs.
        Try
            Dim g As Graphics = e.Graphics
            For Each col As Column In m_container.Columns.GetColumns
                If col.HasHeaderCell Then
                    col.HeaderCellDesign.DrawHeaderBackGround(g, col, New Rectangle(col.X1, Padding.Top, col.RowWidth, Height - Padding.Vertical), GetHeaderCellStatus(col.Index))
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        ' The translation lets the columns and the mouse action draw in column coordinates.
        g.TranslateTransform(m_ScrollOffsetx, 0)
        For Each col As Column In m_container.Columns.GetColumns
            If col.HasHeaderCell Then
                col.HeaderCellDesign.DrawHeader(g, col, New Rectangle(col.X1, Padding.Top, col.RowWidth, Height - Padding.Vertical), GetHeaderCellStatus(col.Index), col.SortDirection)
            End If
        Next
        ' The action's feedback is painted last, so it lies on top of the titles.
        PaintMouseAction(g)
    End Sub

    ''' <summary>
    ''' Only the hovered column gets a status: mouseover when no button is held, mousedown
    ''' otherwise.
    ''' </summary>
    Function GetHeaderCellStatus(ByVal colIdx As Integer) As CellStatus

        If colIdx = m_mouseOverCol Then
            If m_mousedown = Windows.Forms.MouseButtons.None Then
                Return CellStatus.mouseover
            Else
                Return CellStatus.mousedown
            End If
        End If
        Return CellStatus.none
    End Function

    Sub Redraw()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Friend scope means only code in this assembly can create a header. Double buffering with all
    ''' painting in WM_PAINT avoids flicker, and ResizeRedraw repaints the header on every size
    ''' change.
    ''' </summary>
    Friend Sub New(ByVal container As ColumnControlContainer)
        m_container = container

        m_design = New SimpleHeaderCellDesign(Me.Font, Me.ForeColor)

        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.ResizeRedraw, True)
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        m_mouseOverCol = -1
    End Sub

    Public Sub OnColumnAdded(ByVal col As Column)
        Redraw()
    End Sub

    ''' <summary>
    ''' The header repaints only when the offset actually changes.
    ''' </summary>
    Sub SetScrollXPos(ByVal posx As Integer)
        If Not m_ScrollOffsetx = posx Then
            m_ScrollOffsetx = posx
            Redraw()
        End If
    End Sub

    ''' <summary>
    ''' insertbefore is filled through ByRef along with the returned column index.
    ''' </summary>
    Public Function GetInsertIdx(ByVal posx As Integer, ByRef insertbefore As Boolean) As Integer
        Return m_container.Columns.GetInsertIdx(posx, insertbefore)
    End Function
End Class

''' <summary>
''' Header painting runs in two passes: DrawHeaderBackGround is called from OnPaintBackground and
''' DrawHeader from OnPaint.
''' </summary>
Public MustInherit Class HeaderCellDesign
    Public MustOverride Sub DrawHeaderBackGround(ByVal g As Graphics, ByVal listColumn As Column, ByVal rectangle As Rectangle, ByVal status As CellStatus)
    Public MustOverride Sub DrawHeader(ByVal g As Graphics, ByVal listColumn As Column, ByVal rectangle As Rectangle, ByVal status As CellStatus, ByVal sorting As SortingDirection)
End Class

''' <summary>
''' Paints a two-tone vertical gradient, a highlighted variant with an outline, the title
''' left-aligned and vertically centered, and a triangle for the sort direction.
''' </summary>
Public Class SimpleHeaderCellDesign
    Inherits HeaderCellDesign

    Public Property Font As Font
    Public Property ForeColor As Color
    Protected m_brush As SolidBrush

    Sub New(ByVal font As Font, ByVal foreColor As Color)
        MyBase.New()
        Me.Font = font
        Me.ForeColor = foreColor
        m_brush = New SolidBrush(foreColor)
    End Sub

    Public Overrides Sub DrawHeader(ByVal g As Graphics, ByVal listColumn As Column, ByVal rectangle As System.Drawing.Rectangle, ByVal status As CellStatus, ByVal sorting As SortingDirection)
        ' Any status with a nonzero numeric value gets the highlighted fill. The background pass
        ' always uses the plain fill.
        If CInt(status) <> 0 Then
            FillRectangleHightlighted(g, rectangle)

        Else
            FillRectangle(g, rectangle)
        End If
        Dim rectf As RectangleF = New RectangleF(rectangle.X, rectangle.Y, rectangle.Width, rectangle.Height)
        Dim sf As Object = StringFormat.GenericDefault.Clone
        sf.LineAlignment = StringAlignment.Center
        sf.Alignment = StringAlignment.Near
        ' The title is drawn in black, whatever ForeColor holds.
        g.DrawString(listColumn.Text, Font, Brushes.Black, rectf, sf)
        sf.Dispose()
        ' The arrow follows the column's own SortDirection, not the sorting argument.
        DrawDirection(g, listColumn.SortDirection, rectangle)
    End Sub

    Public Overrides Sub DrawHeaderBackGround(ByVal g As Graphics, ByVal listColumn As Column, ByVal rectangle As System.Drawing.Rectangle, ByVal status As CellStatus)
        FillRectangle(g, rectangle)
    End Sub

    Sub FillRectangle(ByVal g As Graphics, ByVal rect As Rectangle)
        Dim c1 As Color = Color.FromArgb(&HFFF2F2F2)
        Dim c2 As Color = Color.FromArgb(&HFFEBEBEB)
        Dim c3 As Color = Color.FromArgb(&HFFDDDDDD)
        Dim c4 As Color = Color.FromArgb(&HFFD1D1D1)

        ' The lower half starts 1 px above the middle and is painted first, so the upper half
        ' drawn next covers the overlap. Example: height 20 gives top rows 0-9 and bottom rows
        ' 9-19, and row 9 ends up with the top gradient.
        FillSecondHalf(g, rect, c3, c4)
        FillFirstHalf(g, rect, c1, c2)
    End Sub

    Sub FillRectangleHightlighted(ByVal g As Graphics, ByVal rect As Rectangle)
        Dim c1 As Color = Color.FromArgb(&HFFE8F6FD)
        Dim c2 As Color = Color.FromArgb(&HFFD9F0FC)
        Dim c3 As Color = Color.FromArgb(&HFFBEE6FD)
        Dim c4 As Color = Color.FromArgb(&HFFA9DBF6)
        Dim lineColor As Color = Color.FromArgb(&HFF48D7FB)

        FillSecondHalf(g, rect, c3, c4)
        FillFirstHalf(g, rect, c1, c2)

        Using lineBrush As New SolidBrush(lineColor), linePen As New Pen(lineBrush)
            ' Width and height minus 2 keep the outline's right and bottom edges inside the cell,
            ' because DrawRectangle covers one pixel beyond its size.
            g.DrawRectangle(linePen, rect.X, rect.Y, rect.Width - 2, rect.Height - 2)
        End Using
    End Sub

    Private Sub FillFirstHalf(ByVal g As Graphics, ByVal rect As System.Drawing.Rectangle, ByVal c1 As Color, ByVal c2 As Color)
        Dim recttop As New Rectangle(rect.X, rect.Y, rect.Width, rect.Height / 2)
        Dim bhead As Brush = New Drawing2D.LinearGradientBrush(recttop, c1, c2, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
        g.FillRectangle(bhead, recttop)
        bhead.Dispose()
    End Sub

    Private Shared Sub FillSecondHalf(ByVal g As Graphics, ByVal rect As System.Drawing.Rectangle, ByVal c1 As Color, ByVal c2 As Color)
        Dim rectbottom As New Rectangle(rect.X, rect.Y + rect.Height / 2 - 1, rect.Width, rect.Height / 2 + 1)
        Dim bbody As Brush = New Drawing2D.LinearGradientBrush(rectbottom, c1, c2, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
        g.FillRectangle(bbody, rectbottom)
        bbody.Dispose()
    End Sub

    Private Sub DrawDirection(ByVal g As Graphics, ByVal sortingDirection As SortingDirection, ByVal r As Rectangle)
        If sortingDirection = sortingDirection.none Then
            Return
        End If
        ' The triangle sits in a square the height of the cell at its right end, inset 3 px at
        ' each side. Example: cell (0,0,100,20) gives a base from X 83 to 97 at Y 10. Ascending
        ' moves the base to Y 14 with the tip at (90,7), pointing up; descending moves it to Y 6
        ' with the tip at (90,13), pointing down.
        Dim p1 As New Point(r.Right + 3 - r.Height, r.Y + Math.Floor(r.Height / 2))
        Dim p2 As New Point(r.Right - 3, p1.Y)
        Dim p3 As Point
        If sortingDirection = sortingDirection.ascending Then
            p1.Y += 4
            p2.Y += 4
            p3 = New Point((p1.X + p2.X) / 2, r.Y + 7)
        Else
            p1.Y -= 4
            p2.Y -= 4
            p3 = New Point((p1.X + p2.X) / 2, r.Bottom - 7)
        End If

        g.FillPolygon(Brushes.Black, New Point() {p1, p2, p3})

    End Sub

End Class
