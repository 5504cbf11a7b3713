''' <summary>
''' Shows a thumbnail in a white 250 by 340 window, placed 40 pixels right of and 80 above the
''' cursor. Further Show calls do nothing, not even swap the image, until Hide resets the flag.
''' </summary>
Public Class ImagePreView
    Private frmImgView As New FormImagePreView
    Private isVisible As Boolean

    Public Sub Show(ByVal thumb As Image)
        Try
            If Not isVisible Then
                frmImgView.Size = New Size(250, 340)
                frmImgView.BackColor = Color.White
                frmImgView.BackgroundImage = thumb

                Dim test As Point = Cursor.Position
                test.X += 40
                test.Y -= 80
                frmImgView.Location = test

                frmImgView.Show(MeGlob.Glob1.FormOverView)
            End If
            isVisible = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Sub Hide()
        isVisible = False
        frmImgView.Hide()

    End Sub
End Class
