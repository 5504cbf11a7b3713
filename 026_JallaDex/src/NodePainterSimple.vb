' Draws the tree's expand and collapse glyphs as small square outlines with a black two-pixel pen:
' a plus for an expandable node, a minus for an expanded node and an empty box for a leaf. Each
' method is called with the glyph's cell rectangle.
Imports System.Drawing

Public Class NodePainterSimple
    Inherits NodePainter

    Protected BackColor As Color = Color.White
    Protected m_brush As SolidBrush = New SolidBrush(Color.Black)
    Protected m_pen As Pen = New Pen(m_brush, 2)
    Protected m_format As StringFormat

#Region "The Constructor"
    Public Sub New(ByVal showIcon As Boolean)
        MyBase.New(showIcon)

        ' The format is cloned from the shared generic default so that changing its alignment does
        ' not alter the shared instance.
        m_format = CType(StringFormat.GenericDefault.Clone(), StringFormat)
        m_format.Alignment = StringAlignment.Near
        m_format.LineAlignment = StringAlignment.Center
    End Sub
#End Region

#Region "Override the DrawNode functionality"
    Protected Overrides Sub DrawExpandableNode(ByVal g As Graphics, ByVal rect As Rectangle)
        ' The box is inset by 3 pixels on every side; for example, a 16x16 cell at (0,0) gives a
        ' 10x10 box at (3,3).
        Dim r As Rectangle = New Rectangle(rect.X + 3, rect.Y + 3, rect.Width - 6, rect.Height - 6)
        g.DrawRectangle(m_pen, r)
        ' The vertical bar of the plus sits at the box's horizontal centre and stops 3 pixels
        ' short of the top and bottom edges; with the 10x10 box, that is x = 8 from y = 6 to y =
        ' 10.
        Dim med As Integer = r.X + Convert.ToInt32(r.Width / 2)
        g.DrawLine(m_pen, med, r.Y + 3, med, r.Y + r.Height - 3)

        Dim med2 As Integer = CInt(r.Y + r.Height / 2)
        g.DrawLine(m_pen, r.X + 3, med2, r.X + r.Width - 3, med2)
    End Sub
    Protected Overrides Sub DrawExpandedNode(ByVal g As Graphics, ByVal rect As Rectangle)
        Dim r As Rectangle = New Rectangle(rect.X + 3, rect.Y + 3, rect.Width - 6, rect.Height - 6)
        g.DrawRectangle(m_pen, r)

        ' The minus is the same horizontal bar as in the plus glyph, without the vertical bar.
        Dim med As Integer = CInt(r.Y + r.Height / 2)
        g.DrawLine(m_pen, r.X + 3, med, r.X + r.Width - 3, med)

    End Sub
    Protected Overrides Sub DrawLeafNode(ByVal g As Graphics, ByVal rect As Rectangle)
        Dim r As Rectangle = New Rectangle(rect.X + 3, rect.Y + 3, rect.Width - 6, rect.Height - 6)
        g.DrawRectangle(m_pen, r)

    End Sub
#End Region

End Class
