''' <summary>
''' When the container is empty, its Paint handler draws a localised hint text in a 10-point regular
''' copy of the control's font, starting 20 pixels from the left and 20 pixels narrower and shorter
''' than the client area, disposing the font after each paint.
''' </summary>
Public Class MainSearchContainer
   Inherits ContFinal

   Private Sub MainSearchContainer_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
      If IsEmpty Then
         Dim txtPos As PointF
         Dim txtSize As SizeF
         Dim msg As String
         txtSize = New SizeF(ClientRectangle.Width - 20, ClientRectangle.Height - 20)
         txtPos = New PointF(20, 0)
         msg = LngSelect.LocalisationDb.GetLng(2526)
         Using hintFont As New Font(Font.FontFamily, 10, FontStyle.Regular)
            e.Graphics.DrawString(msg, hintFont, Brushes.Black, _
               New RectangleF(txtPos.X, txtPos.Y, txtSize.Width, txtSize.Height))
         End Using
      End If
   End Sub

End Class
