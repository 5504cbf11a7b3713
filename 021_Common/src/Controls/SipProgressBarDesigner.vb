' Static painting routines shared by SipProgressBar and SipToolStripProgressBar. Draw fills the
' inset background, then the green, red and gray bars in that order, each starting at the left
' edge so later bars cover earlier ones. It then draws a gray one-pixel border and optional
' centred text. Colours come from Colors.GetColor, and each fill is delegated to
' RectangleFiller.FillRectangle.
Imports Common.Controls.Constants
Namespace Controls
Public Class SipProgressBarDesigner

    Public Shared Sub Draw(g As Graphics, ByVal rect As Rectangle, ByVal greenPercent As Integer, ByVal redPercent As Integer, ByVal grayPercent As Integer)
        Draw(g, rect, greenPercent, redPercent, grayPercent, Nothing, Nothing, "")
    End Sub

    Public Shared Sub Draw(g As Graphics, ByVal rect As Rectangle, ByVal greenPercent As Integer, ByVal redPercent As Integer, ByVal grayPercent As Integer, ByVal inForeColor As Color, ByVal inFont As Font, ByVal inText As String)
        If IsNothing(g) Then Exit Sub
        ' Green is drawn as green plus red, and red is painted over its start: green 30 and red 20
        ' show red across the first 20 percent and green from 20 to 50.
        Dim tempPercent As Integer = greenPercent + redPercent
        DrawProgressBackground(g, rect, tempPercent, redPercent, grayPercent)
        DrawProgressBorder(g, rect)
        If Not String.IsNullOrWhiteSpace(inText) Then DrawText(g, rect, inForeColor, inFont, inText)


    End Sub

    Private Shared Sub DrawProgressBorder(g As Graphics, inRect As Rectangle)

        '' service control
        Dim ctrlRight As Integer = inRect.Width + inRect.X - 1
        Dim ctrlBottom As Integer = inRect.Height + inRect.Y - 1
        Dim x As Integer = inRect.X
        Dim y As Integer = inRect.Y
        Dim pen1 As New Pen(Color.Gray)

        Dim br As Brush = New SolidBrush(Color.FromArgb(145, 145, 145))

        ' The four edges stop one pixel short of each corner, which stays unpainted; ctrlRight and
        ' ctrlBottom are the last pixel column and row inside the rectangle.
        g.DrawLine(pen1, x + 1, y, ctrlRight - 1, y)
        g.DrawLine(pen1, ctrlRight, y + 1, ctrlRight, ctrlBottom - 1)
        g.DrawLine(pen1, x, y + 1, x, ctrlBottom - 1)
        g.DrawLine(pen1, x + 1, ctrlBottom, ctrlRight - 1, ctrlBottom)
        pen1.Dispose()
        br.Dispose()
    End Sub

    Private Shared Sub DrawProgressBackground(g As Graphics, inRect As Rectangle, greenPercent As Integer, redPercent As Integer, grayPercent As Integer)
        Dim ctrlProgressGray1 As Colors.ButtonColor = Colors.GetColor(Colors.ColorStyle.progressGray, Constants.MouseState.down, True)
        Dim ctrlProgressGray2 As Colors.ButtonColor = Colors.GetColor(Colors.ColorStyle.progressGray, Constants.MouseState.down, False)
        ' Inset one pixel left and right so the fills do not cover the border's side lines.
        Dim mainRect As New Rectangle(inRect.X + 1, inRect.Y, inRect.Width - 2, inRect.Height)

        Dim gRect As Rectangle

        '' ontop of the main background fill we draw the colored progress bars
        '' ok so lets compute their stats
        Dim progressWidth As Integer = 0
        If IsNothing(g) Then Exit Sub
        DrawProgressBackground(g, mainRect, ctrlProgressGray1, ctrlProgressGray2)
        For i As Integer = 1 To 3
            Dim percent As Integer = 0
            Dim gclr1 As Colors.ButtonColor = Nothing
            Dim gclr2 As Colors.ButtonColor = Nothing

            If i = 1 Then
                percent = greenPercent
                gclr1 = Colors.GetColor(Colors.ColorStyle.green, Constants.MouseState.down, True)
                gclr2 = Colors.GetColor(Colors.ColorStyle.green, Constants.MouseState.down, False)
            ElseIf i = 2 Then
                percent = redPercent
                gclr1 = Colors.GetColor(Colors.ColorStyle.red, Constants.MouseState.down, True)
                gclr2 = Colors.GetColor(Colors.ColorStyle.red, Constants.MouseState.down, False)
            ElseIf i = 3 Then
                percent = grayPercent
                gclr1 = Colors.GetColor(Colors.ColorStyle.progressDimGray, Constants.MouseState.down, True)
                gclr2 = Colors.GetColor(Colors.ColorStyle.progressDimGray, Constants.MouseState.down, False)
            End If
            ' Percents above 100 are capped; a negative one yields a negative width, and that bar
            ' is skipped below.
            If percent > 100 Then percent = 100
            ' Width is the percent of the inner width: a 102 pixel rectangle at 50 percent gives
            ' 100/100*50 = 50 pixels, rounded to an integer.
            progressWidth = (Convert.ToDouble(inRect.Width - 2) / Convert.ToDouble(100)) * Convert.ToDouble(percent)
            If progressWidth > inRect.Width Then progressWidth = inRect.Width
            ' Any positive percent shows at least one pixel, however narrow the rectangle.
            If percent > 0 And progressWidth < 1 Then
                progressWidth = 1
            End If

            gRect = New Rectangle(inRect.X + 1, inRect.Y, progressWidth, inRect.Height)

            If gRect.Width > 0 Then
                DrawProgressBackground(g, gRect, gclr1, gclr2)
            End If
        Next

    End Sub

    Private Shared Sub DrawText(g As Graphics, inRect As Rectangle, inForeColor As Color, inFont As Font, inText As String)
        Dim fmt As New StringFormat(StringFormatFlags.NoWrap)
        Dim size As SizeF = g.MeasureString(inText, inFont, New SizeF(inRect.Width, inRect.Height), fmt, inText.Length, 1)
        fmt.Dispose()
        Dim w As Integer = inRect.Width
        Dim h As Integer = inRect.Height

        ' Centres within the rectangle's size measured from the origin: a 200 pixel width and 60
        ' pixel text give x = 100 - 30 = 70.
        Dim textX As Integer = CInt(w / 2) - CInt(size.Width / 2)
        Dim textY As Integer = CInt(h / 2) - CInt(size.Height / 2)

        Dim brush = New SolidBrush(inForeColor)

        g.DrawString(inText, inFont, brush, textX, textY)
        brush.Dispose()
    End Sub

    Private Shared Sub DrawProgressBackground(g As Graphics, inRect As Rectangle, clr1 As Colors.ButtonColor, clr2 As Colors.ButtonColor)
        RectangleFiller.FillRectangle(g, inRect, clr1.Color1, clr1.Color2, clr2.Color1, clr2.Color2)
    End Sub
End Class
End Namespace
