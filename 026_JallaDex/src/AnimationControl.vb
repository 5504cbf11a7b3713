''' <summary>
''' Abstract user control that repaints itself on a timer. After StartAnimation enables the timer,
''' each tick invalidates the control, and the paint that follows runs the base painting and then
''' the subclass's DoPaint. StopAnimation stops the repaints.
''' </summary>
Public MustInherit Class AnimationControl
    Inherits System.Windows.Forms.UserControl
    Protected WithEvents m_timer As Windows.Forms.Timer

    Public Sub New()
        m_timer = New Timer
        m_timer.Enabled = False
        ' Math.Floor(3000 / 90) gives 33, so a running timer invalidates the control about every
        ' 33 ms.
        m_timer.Interval = Math.Floor(3000 / 90)
    End Sub

    Protected MustOverride Sub DoPaint(ByVal e As Windows.Forms.PaintEventArgs)

    Private Sub m_timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_timer.Tick
        Invalidate()
    End Sub

    Public Sub StartAnimation()
        m_timer.Enabled = True
    End Sub

    Public Sub StopAnimation()
        m_timer.Enabled = False
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(e)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        DoPaint(e)
    End Sub
End Class
