' A status strip label that paints the same three percentage bars through SipProgressBarDesigner,
' without text. Every setter stores the value and repaints, even when it is unchanged.
Namespace Controls
Public Class SipToolStripProgressBar
    Inherits ToolStripStatusLabel

    Private meGreenPercent As Integer = 0
    Private meRedPercent As Integer = 0
    Private meGrayPercent As Integer = 0


    Public Property GrayPercent As Integer
        Get
            Return meGrayPercent
        End Get
        Set(value As Integer)

            meGrayPercent = value
            Me.Refresh()
        End Set
    End Property

    Public Property GreenPercent As Integer
        Get
            Return meGreenPercent
        End Get
        Set(value As Integer)
            meGreenPercent = value
            Me.Refresh()
        End Set
    End Property
    Public Property RedPercent As Integer
        Get
            Return meRedPercent
        End Get
        Set(value As Integer)
            meRedPercent = value
            Me.Refresh()
        End Set
    End Property

    Private Overloads Sub Refresh()
        ' A tool strip item has no window of its own, so repainting means invalidating its bounds
        ' on the owning strip.
        If Not Me.Parent Is Nothing Then Me.Parent.Invalidate(Me.Bounds)
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)

        If IsNothing(e.Graphics) Then Exit Sub
        ' The rectangle is one pixel smaller than the item so the border's right and bottom lines
        ' fall inside it.
        SipProgressBarDesigner.Draw(e.Graphics, New Rectangle(0, 0, Me.Width - 1, Me.Height - 1), meGreenPercent, meRedPercent, meGrayPercent)

    End Sub
End Class
End Namespace
