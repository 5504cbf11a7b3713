' Defines the drag behaviours used by the header and the column control. Each MouseAction receives
' positions through SetMousePos, paints feedback in Draw, and ends with one call to Close to apply
' its result or Abort to drop it. Every subclass here leaves Abort empty and changes nothing until
' Close. The column actions work on header column indexes, while the row and rectangle actions ask
' a ColumnControl for row geometry, drop effects and the final insert or selection.
Imports ModelInterfaces

Public MustInherit Class MouseAction
    Public MustOverride Sub SetMousePos(ByVal pos As Point)
    Public MustOverride Sub Draw(ByVal g As Graphics)
    Public MustOverride Sub Close()
    Public MustOverride Sub Abort()
End Class

Public Class ReorderColumnMouseAction
    Inherits MouseAction

    Protected m_colhc As ColumnHeader
    Protected m_selectedColumnIdx As Integer
    Protected m_mousePos As Point
    Protected m_insertIdx As Integer
    Protected m_insertbefore As Boolean

    Public Sub New(ByVal colhc As ColumnHeader, ByVal selectedColumnIdx As Integer)
        MyBase.New()
        m_colhc = colhc
        m_selectedColumnIdx = selectedColumnIdx
        ' Until the pointer moves, the column drops before itself, which changes nothing.
        m_insertIdx = selectedColumnIdx
        m_insertbefore = True
    End Sub

    Public Overrides Sub SetMousePos(ByVal pos As System.Drawing.Point)
        ' pos arrives in column coordinates. The collection picks the target index and sets
        ' m_insertbefore through ByRef.
        m_mousePos = pos
        m_insertIdx = m_colhc.GetInsertIdx(pos.X, m_insertbefore)
    End Sub

    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        ' A negative index draws no marker.
        If m_insertIdx < 0 Then
            Return
        End If
        Dim p As Pen
        ' Red marks a drop onto the dragged column itself and blue a real move. The 6x25 px marker
        ' is centered on the target's left edge for before and on its right edge for after.
        If m_insertIdx = m_selectedColumnIdx Then
            p = Pens.Red
        Else
            p = Pens.Blue
        End If
        If m_insertbefore Then
            Dim col As Column = m_colhc.GetColumn(m_insertIdx)
            g.DrawRectangle(p, New Rectangle(col.X1 - 3, m_colhc.Padding.Top, 6, 25))
        Else
            Dim col As Column = m_colhc.GetColumn(m_insertIdx)
            g.DrawRectangle(p, New Rectangle(col.X2 - 3, m_colhc.Padding.Top, 6, 25))
        End If
    End Sub

    Public Overrides Sub Abort()

    End Sub

    Public Overrides Sub Close()
        ' Only a drop before the column itself is skipped; a drop after itself still goes to
        ' SetColumnToIdx.
        If m_selectedColumnIdx = m_insertIdx And m_insertbefore Then
            Return
        End If
        m_colhc.SetColumnToIdx(m_selectedColumnIdx, m_insertIdx, m_insertbefore)
    End Sub
End Class

Public Class ResizeColumnMouseAction
    Inherits MouseAction

    Protected m_c As ColumnControlContainer
    Protected m_colIdx As Integer
    ''' <summary>
    ''' X where the resize began, in column coordinates.
    ''' </summary>
    Protected m_xposStart As Integer
    Protected m_mousePos As Point
    Protected m_mousePosSet As Boolean

    Public Sub New(ByVal c As ColumnControlContainer, ByVal colIdx As Integer, ByVal xposStart As Integer)
        MyBase.New()
        m_c = c
        m_colIdx = colIdx
        m_mousePosSet = False
        m_xposStart = xposStart
    End Sub

    Public Overrides Sub Abort()

    End Sub

    Public Overrides Sub Close()
        ' The width change is the pointer's travel: a start at X 200 and a release at 230 gives
        ' +30, and a release at 180 gives -20. A release with no move changes nothing.
        If m_mousePosSet Then
            m_c.Columns.ResizeColumn(m_colIdx, m_mousePos.X - m_xposStart)
        End If
    End Sub

    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        If m_mousePosSet Then
            ' Draws a 5 px gray guide centered on the pointer, as tall as the header.
            g.DrawRectangle(Pens.Gray, New Rectangle(m_mousePos.X - 2, 0, 5, m_c.HeaderHeight))
        End If
    End Sub

    Public Overrides Sub SetMousePos(ByVal pos As System.Drawing.Point)
        m_mousePosSet = True
        m_mousePos = pos
    End Sub
End Class

Public Class ChangeOrderMouseAction
    Inherits MouseAction

    Protected m_container As ColumnControl
    Protected m_mouseDownPos As Point
    Protected m_mousePos As Point
    Protected m_selectedRow As Integer
    Protected m_insertAtRow As Integer
    Protected m_insertPos As InsertPos

    Public Sub New(ByVal container As ColumnControl, ByVal mouseDownPos As Point, ByVal selectedRow As Integer)
        MyBase.New()

        m_container = container
        m_mouseDownPos = mouseDownPos
        m_mousePos = mouseDownPos
        m_selectedRow = selectedRow
        ' Until the pointer moves, the target is the dragged row itself, so Close changes nothing.
        m_insertAtRow = selectedRow
    End Sub

    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        If m_selectedRow = m_insertAtRow Then
            Return
        End If
        ' No arrow is drawn while the target is the dragged row.
        m_container.DrawInsertArrow(g, m_insertAtRow, m_insertPos, m_mousePos)
    End Sub

    Public Overrides Sub Abort()
    End Sub

    Public Overrides Sub Close()
        If m_selectedRow = m_insertAtRow Then
            Return
        End If
        ' The target row and zone go to InsertSelection.
        m_container.InsertSelection(m_insertAtRow, m_insertPos)
    End Sub

    Public Overrides Sub SetMousePos(ByVal pos As System.Drawing.Point)
        m_mousePos = pos
        ' The row under the pointer's Y becomes the target before its rectangle decides the zone.
        m_insertAtRow = m_container.GetRowFromY(pos.Y)

        Dim rect As Rectangle = m_container.GetRowRect(m_insertAtRow)
        ' Pointer outside the row horizontally gives parent. More than 4 px inside top
        ' and bottom gives into. Otherwise the nearer edge decides, and a tie gives before.
        ' Example: row Y 40-60 gives Y 45 into, Y 42 before, Y 58 after.
        If rect.X <= pos.X AndAlso pos.X <= rect.Right Then
            If (rect.Y + 4 <= m_mousePos.Y AndAlso m_mousePos.Y <= rect.Bottom - 4) Then
                m_insertPos = InsertPos.into
            ElseIf Math.Abs(rect.Top - m_mousePos.Y) > Math.Abs(rect.Bottom - m_mousePos.Y) Then
                m_insertPos = InsertPos.after
            Else
                m_insertPos = InsertPos.before
            End If
        Else
            m_insertPos = InsertPos.parent
        End If

    End Sub

End Class

Public Class SelectDropDestMouseAction
    Inherits MouseAction

    Protected m_mousePos As Point
    Protected m_container As ColumnControl
    Protected m_insertAtRow As Integer
    Protected m_insertPos As InsertPos
    Protected m_data As IDataObject
    Protected m_effect As DragDropEffects

    Public Sub New(ByVal container As ColumnControl, ByVal mousePos As Point, ByVal data As IDataObject)
        MyBase.New()
        m_mousePos = mousePos
        m_container = container
        m_data = data
        ' The effect stays None until the first SetMousePos.
        m_effect = DragDropEffects.None
    End Sub

    Public Overrides Sub Abort()
    End Sub

    Public Overrides Sub Close()
        ' Called for every position, parent included. The control decides what to
        ' accept.
        m_container.InsertDropData(m_insertAtRow, m_insertPos, m_data)
    End Sub

    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        ' Unlike ChangeOrderMouseAction, the arrow is drawn for every target, including the row
        ' under the start position.
        m_container.DrawInsertArrow(g, m_insertAtRow, m_insertPos, m_mousePos)
    End Sub

    ''' <summary>
    ''' Returns the effect computed at the latest position.
    ''' </summary>
    Public Function GetEffect() As DragDropEffects
        Return m_effect
    End Function

    Public Overrides Sub SetMousePos(ByVal pos As System.Drawing.Point)
        m_mousePos = pos
        m_insertAtRow = m_container.GetRowFromY(pos.Y)

        Dim rect As Rectangle = m_container.GetRowRect(m_insertAtRow)
        ' The zones follow the same rules as in ChangeOrderMouseAction. The control is asked for
        ' the drop effect at every move, parent zone included.
        If rect.X <= pos.X AndAlso pos.X <= rect.Right Then
            If (rect.Y + 4 <= m_mousePos.Y AndAlso m_mousePos.Y <= rect.Bottom - 4) Then
                m_insertPos = InsertPos.into
            ElseIf Math.Abs(rect.Top - m_mousePos.Y) > Math.Abs(rect.Bottom - m_mousePos.Y) Then
                m_insertPos = InsertPos.after
            Else
                m_insertPos = InsertPos.before
            End If
            m_effect = m_container.GetDropEffect(m_insertAtRow, m_insertPos, m_data)
        Else
            m_insertPos = InsertPos.parent
            m_effect = m_container.GetDropEffect(m_insertAtRow, m_insertPos, m_data)
        End If
    End Sub

End Class

Public Class DragRectangleMouseAction
    Inherits MouseAction

    Protected m_startpos As Point
    Protected m_colCtrl As ColumnControl
    Protected m_mousePos As Point
    Protected m_color As Color
    Protected m_pen As Pen
    Protected m_color2 As Color
    Protected m_brush2 As SolidBrush

    Public Sub New(ByVal c As ColumnControl, ByVal startpos As Point)
        m_colCtrl = c
        m_startpos = startpos
        m_mousePos = startpos
        ' The outline is opaque blue; the fill is the same blue at alpha 180.
        m_color = Color.FromArgb(51, 153, 255)
        m_pen = New Pen(m_color, 1)
        m_color2 = Color.FromArgb(180, m_color)
        m_brush2 = New SolidBrush(m_color2)
    End Sub

    Public Overrides Sub SetMousePos(ByVal pos As System.Drawing.Point)
        m_mousePos = pos
    End Sub

    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        Dim rect As Rectangle = GetRect()
        g.FillRectangle(m_brush2, rect)
        g.DrawRectangle(m_pen, rect)
    End Sub

    Public Overrides Sub Abort()
    End Sub

    Public Overrides Sub Close()
        ' The final rectangle goes to SelectItemsFromRectangle.
        m_colCtrl.SelectItemsFromRectangle(GetRect())
    End Sub

    Function GetRect() As Rectangle
        ' Normalizes so dragging up or left works, and adds 3 px so a press without movement still
        ' gives a 3x3 box. Example: start (10,10) and pointer (4,20) give X 4, Y 10, width 9,
        ' height 13.
        Dim rect As New Rectangle(Math.Min(m_mousePos.X, m_startpos.X), Math.Min(m_mousePos.Y, m_startpos.Y), 1, 1)
        rect.Width = Math.Max(m_mousePos.X, m_startpos.X) - rect.X + 3
        rect.Height = Math.Max(m_mousePos.Y, m_startpos.Y) - rect.Y + 3
        Return rect
    End Function
End Class
