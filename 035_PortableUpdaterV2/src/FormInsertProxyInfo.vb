''' <summary>
''' Asks for the proxy user name and password after the proxy refused the request (407); cBxSve
''' asks to save them in config.ini.
''' </summary>
Public Class FormInsertProxyInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both start empty and are set only when OK is clicked, so after any other way of closing they
    ''' keep their previous value. The save choice is not copied here and is read from cBxSve
    ''' itself.
    ''' </summary>
    Public usrNme As String = ""
    Public pwd As String = ""

    Friend WithEvents txtUsr As New TextBox With {.Location = New Drawing.Point(100, 12), .Width = 180}
    ''' <summary>
    ''' UseSystemPasswordChar masks the typed password.
    ''' </summary>
    Friend WithEvents txtPwd As New TextBox With {.Location = New Drawing.Point(100, 40), .Width = 180, .UseSystemPasswordChar = True}
    Friend WithEvents cBxSve As New CheckBox With {.Location = New Drawing.Point(100, 68), .Width = 180, .Text = "save"}
    ''' <summary>
    ''' Its DialogResult ends a modal show with OK once the click has been handled. With
    ''' AcceptButton set, Enter does the same.
    ''' </summary>
    Friend WithEvents btnOk As New Button With {.Location = New Drawing.Point(205, 96), .Text = "OK", .DialogResult = DialogResult.OK}

    Public Sub New()
        Me.Text = "Proxy authentication"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ClientSize = New Drawing.Size(295, 130)
        Me.AcceptButton = btnOk
        Me.Controls.AddRange(New Control() {New Label With {.Location = New Drawing.Point(12, 15), .Text = "User name:"},
                                           New Label With {.Location = New Drawing.Point(12, 43), .Text = "Password:"},
                                           txtUsr, txtPwd, cBxSve, btnOk})
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        usrNme = txtUsr.Text
        pwd = txtPwd.Text
    End Sub
End Class
