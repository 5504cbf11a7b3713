''' <summary>
''' Draws the box glyphs: a white square with a grey border, with a dark blue plus when the node can
''' expand or a minus when it is expanded; leaves draw nothing. All offsets are fixed pixels from
''' the box's top-left corner.
''' </summary>
Public Class NodePainterElegant
    Inherits NodePainter

    Public Sub New(ByVal showIcon As Boolean)
        MyBase.New(showIcon)

    End Sub


    Public Sub PaintNodeBorder(ByVal g As Graphics, ByVal r As Rectangle)
        ' Border from +4 to +12 around a white 8x8 fill, centred on +8, which matches the 8-pixel
        ' offsets NodePainter uses for lines.
        g.FillRectangle(Brushes.White, r.X + 4, r.Y + 4, 8, 8)
        g.DrawLine(Pens.Gray, r.X + 5, r.Y + 4, r.X + 11, r.Y + 4)
        g.DrawLine(Pens.Gray, r.X + 4, r.Y + 5, r.X + 4, r.Y + 11)
        g.DrawLine(Pens.Gray, r.X + 12, r.Y + 5, r.X + 12, r.Y + 11)
        g.DrawLine(Pens.Gray, r.X + 5, r.Y + 12, r.X + 11, r.Y + 12)

    End Sub

    Protected Overrides Sub DrawExpandableNode(ByVal g As Graphics, ByVal r As Rectangle)
        PaintNodeBorder(g, r)
        Using pen As New Pen(Color.FromArgb(255, 41, 66, 114))
            g.DrawLine(pen, r.X + 6, r.Y + 8, r.X + 10, r.Y + 8)
            g.DrawLine(pen, r.X + 8, r.Y + 6, r.X + 8, r.Y + 10)
        End Using
    End Sub

    Protected Overrides Sub DrawExpandedNode(ByVal g As Graphics, ByVal r As Rectangle)
        PaintNodeBorder(g, r)
        Using pen As New Pen(Color.FromArgb(255, 41, 66, 114))
            g.DrawLine(pen, r.X + 6, r.Y + 8, r.X + 10, r.Y + 8)
        End Using
    End Sub

    Protected Overrides Sub DrawLeafNode(ByVal g As Graphics, ByVal rect As System.Drawing.Rectangle)
    End Sub
End Class
