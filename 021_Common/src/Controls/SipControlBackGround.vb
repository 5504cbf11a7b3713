' Paints a vertical gradient background onto any control it is attached to by hooking that
' control's Paint event rather than subclassing it. The constructor and AddCtrl attach controls.
' Each paint then calls DrawBackGround with the style stored at construction and a color pair
' looked up from the stored color style and mouse state. The double style splits the control into
' a lower band and an upper band with separate color pairs, while the linear style runs one
' gradient over the whole height.
Namespace Controls
Public Class SipControlBackGround
    Public Enum SipControlGradientSyle
        linear = 1
        doubleGradient = 2
    End Enum

    Private meStyle As SipControlGradientSyle = SipControlGradientSyle.doubleGradient
    Private meColorStyle As Common.Controls.Constants.Colors.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
    Private meMState As Common.Controls.Constants.MouseState = Common.Controls.Constants.MouseState.normal

    Public Sub New(ByVal inCtrl As Control, Optional ByVal style As SipControlGradientSyle = SipControlGradientSyle.doubleGradient)
        AddCtrl(inCtrl)
        meStyle = style
    End Sub


    Public Sub AddCtrl(ByVal inCtrl As Control)
        AddHandler inCtrl.Paint, AddressOf orgCtrl_Paint
    End Sub


    Private Sub orgCtrl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Me.DrawBackGround(e.Graphics, sender, meStyle)
    End Sub

    Protected Overridable Sub DrawBackGround(ByVal g As Graphics, ByVal sender As Object, Optional ByVal style As SipControlGradientSyle = SipControlGradientSyle.doubleGradient)
        ' Draw Background
        Dim gradienRec As Rectangle
        Dim brush As Brush
        Dim color1 As Color
        Dim color2 As Color
        Dim oneBorder As Integer = 0

        Try

            If style = SipControlGradientSyle.doubleGradient Then
                ' Lower band: for a Height of 20 it starts at row 9 with height 11 and reaches the
                ' bottom edge. The upper band is drawn after it over rows 0 to 9, so the upper
                ' band covers the shared row 9.
                gradienRec = New Rectangle(oneBorder, (sender.Height / 2) - 1, sender.Width - (oneBorder * 2), (sender.Height / 2) + 1 + (oneBorder))
                color1 = Common.Controls.Constants.Colors.GetColor(meColorStyle, meMState, False).Color1
                color2 = Common.Controls.Constants.Colors.GetColor(meColorStyle, meMState, False).Color2

                ' The band is skipped when it has no area, so the gradient brush is never built
                ' from an empty rectangle.
                If gradienRec.Width > 0 AndAlso gradienRec.Height > 0 Then
                    brush = New Drawing2D.LinearGradientBrush(gradienRec, color1, color2, Drawing2D.LinearGradientMode.Vertical)
                    g.FillRectangle(brush, gradienRec)
                    brush.Dispose()
                End If

                gradienRec = New Rectangle(oneBorder, oneBorder, sender.Width - (oneBorder * 2), (sender.Height / 2) - oneBorder)
                color1 = Common.Controls.Constants.Colors.GetColor(meColorStyle, meMState, True).Color1
                color2 = Common.Controls.Constants.Colors.GetColor(meColorStyle, meMState, True).Color2

                If gradienRec.Width > 0 AndAlso gradienRec.Height > 0 Then
                    brush = New Drawing2D.LinearGradientBrush(gradienRec, color1, color2, Drawing2D.LinearGradientMode.Vertical)
                    g.FillRectangle(brush, gradienRec)
                    brush.Dispose()
                End If
            ElseIf style = SipControlGradientSyle.linear Then
                gradienRec = New Rectangle(oneBorder, 0, sender.Width - (oneBorder * 2), sender.Height)
                ' The top color comes from the upper-band pair and the bottom color from the
                ' lower-band pair, so one gradient spans what the double style splits in two.
                color1 = Common.Controls.Constants.Colors.GetColor(meColorStyle, meMState, True).Color1
                color2 = Common.Controls.Constants.Colors.GetColor(meColorStyle, meMState, False).Color2
                brush = New Drawing2D.LinearGradientBrush(gradienRec, color1, color2, Drawing2D.LinearGradientMode.Vertical)
                g.FillRectangle(brush, gradienRec)
                brush.Dispose()
            End If
        Catch ex As Exception
            ' Drawing errors are reported here instead of escaping the Paint handler.
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

End Class
End Namespace
