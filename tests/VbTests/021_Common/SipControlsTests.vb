Imports System.Drawing
Imports System.Windows.Forms
Imports Common.Controls

''' <summary>
''' These tests work the controls directly through their protected On… methods on a shown form.
''' </summary>
Public Class SipControlsTests

    ''' <summary>
    ''' Button that lets the test press and release keys and move the mouse over it.
    ''' </summary>
    Public Class KeyedButton
        Inherits SipSimpleButton

        ''' <summary>
        ''' Calling the protected handlers directly sends a full key press without a message loop.
        ''' </summary>
        Public Sub PressAndReleaseSpace()
            OnKeyDown(New KeyEventArgs(Keys.Space))
            OnKeyUp(New KeyEventArgs(Keys.Space))
        End Sub

        Public Sub MoveTo(ByVal x As Integer, ByVal y As Integer)
            ' MouseButtons.None makes this a plain hover move with no button held.
            OnMouseMove(New MouseEventArgs(MouseButtons.None, 0, x, y, 0))
        End Sub
    End Class

    <Fact>
    Public Sub SpaceKeyOnADraggableButtonClicksItAndALaterMouseMoveStartsNoDrag()
        Using f As New Form
            Dim btn As New KeyedButton With {.Size = New Size(80, 24), .AllowDrag = True}
            f.Controls.Add(btn)
            f.Show()
            Dim clicks As Integer = 0
            Dim drags As Integer = 0
            AddHandler btn.Click, Sub(s, e) clicks += 1
            AddHandler btn.PreDragDrop, Sub(ByRef data As DataObject, ByRef effects As DragDropEffects) drags += 1

            btn.PressAndReleaseSpace()
            ' A move that follows a key press must not be taken as a drag start, so the result is
            ' one click and no drags.
            btn.MoveTo(40, 12)

            Assert.Equal(1, clicks)
            Assert.Equal(0, drags)
        End Using
    End Sub

    <Fact>
    Public Sub LandscapePictureInALandscapeBoxIsRenderedAtTheBoxWidth()
        Using f As New Form With {.ClientSize = New Size(500, 400)}
            Dim zoom As New ZoomableImage With {.Size = New Size(400, 300)}
            f.Controls.Add(zoom)
            f.Show()
            Dim box As PictureBox = zoom.Controls.OfType(Of PictureBox)().Single()

            ' 1600×1200 has the same 4:3 ratio as the 400×300 box, so fitting it to the box width
            ' gives exactly 400×300.
            Using page As New Bitmap(1600, 1200)
                zoom.SetPicture(page)
                Dim until As Date = Date.Now.AddSeconds(10)
                ' The loop pumps messages for up to ten seconds, because the inner PictureBox is
                ' given its image only later and not inside SetPicture.
                While box.Image Is Nothing AndAlso Date.Now < until
                    Application.DoEvents()
                    Threading.Thread.Sleep(10)
                End While

                Assert.NotNull(box.Image)
                Assert.Equal(New Size(400, 300), box.Image.Size)
            End Using
        End Using
    End Sub

End Class
