Namespace Tools

    ''' <summary>
    ''' Drag cursor that shows a short text beside the arrow. SetDragCursor attaches it to the
    ''' control that starts the drag; GiveFeedback is raised for each feedback of that drag, after
    ''' the cursor is set.
    ''' </summary>
    Public Class Cursor
        ''' <summary>
        ''' Handlers run before the text cursor is applied. When a cursor exists, the handler's own
        ''' choice of UseDefaultCursors is replaced by False.
        ''' </summary>
        Public Event GiveFeedback(ByVal sender As Object, ByVal e As GiveFeedbackEventArgs)

        Private meCursor As System.Windows.Forms.Cursor = Nothing
        Private meControl As Control = Nothing

        Public Sub SetDragCursor(ByVal inCtrl As Control, ByVal text As String)
            ' The handler moves only when the control changes. A repeated call with the same
            ' control therefore only swaps the text and never subscribes twice, and the previous
            ' control stops showing this cursor.
            If meControl IsNot inCtrl Then
                If meControl IsNot Nothing Then RemoveHandler meControl.GiveFeedback, AddressOf Control_GiveFeedback
                meControl = inCtrl
                AddHandler meControl.GiveFeedback, AddressOf Control_GiveFeedback
            End If
            meCursor = CreateCursor(text)
        End Sub

        Private Shared Function CreateCursor(ByVal text As String) As System.Windows.Forms.Cursor
            Dim f As Font = SystemFonts.DefaultFont
            Dim textSize As Size = TextRenderer.MeasureText(If(text, ""), f)
            ' The bitmap is at least 32 by 32 so the whole arrow fits, with 20 pixels of room for
            ' the text box. For example, text measuring 60 by 13 gives an 80 by 33 bitmap.
            Using bmp As New Bitmap(Math.Max(32, textSize.Width + 20), Math.Max(32, textSize.Height + 20))
                Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)
                    g.Clear(Color.Transparent)
                    Cursors.Default.Draw(g, New Rectangle(0, 0, 32, 32))
                    If Not String.IsNullOrEmpty(text) Then
                        ' The text box starts at (16, 18), over the lower right of the arrow. The
                        ' text sits one pixel in from the box's left edge.
                        g.FillRectangle(Brushes.LightYellow, 16, 18, textSize.Width + 2, textSize.Height)
                        g.DrawRectangle(Pens.Gray, 16, 18, textSize.Width + 2, textSize.Height)
                        TextRenderer.DrawText(g, text, f, New Point(17, 18), Color.Black)
                    End If
                End Using
                ' The icon handle is taken before the Using block disposes the bitmap.
                Return New System.Windows.Forms.Cursor(bmp.GetHicon())
            End Using
        End Function

        Private Sub Control_GiveFeedback(ByVal sender As Object, ByVal e As GiveFeedbackEventArgs)
            RaiseEvent GiveFeedback(sender, e)
            If meCursor IsNot Nothing Then
                ' Without this, Windows Forms puts the standard drag cursor back after the handler
                ' returns.
                e.UseDefaultCursors = False
                System.Windows.Forms.Cursor.Current = meCursor
            End If
        End Sub
    End Class

End Namespace
