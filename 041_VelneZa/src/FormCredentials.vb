Imports System.Drawing
Imports VelneZa.MessageCompClient

''' <summary>
''' Asks for the proxy's user name and password after the proxy answered 407. OK stores them in
''' the proxy settings (config.ini) and makes that proxy, with these credentials, the global one,
''' so the request can be repeated.
''' </summary>
Public Class FormCredentials
    Inherits Form

    Private txtUser As New TextBox With {.Location = New Point(110, 12), .Width = 180}
    Private txtPassword As New TextBox With {.Location = New Point(110, 40), .Width = 180, .UseSystemPasswordChar = True}

    Public Sub New()
        Dim cfg As CustomProxyCfg = CustomProxyCfg.Default.GetCfg()
        Text = "Proxy Authentication Required (407)"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(300, 108)
        txtUser.Text = cfg.ProxyUserName
        txtPassword.Text = cfg.ProxyPassword
        Dim btnOk As New Button With {.Text = "OK", .Location = New Point(134, 72), .DialogResult = DialogResult.OK}
        Dim btnCancel As New Button With {.Text = "Cancel", .Location = New Point(215, 72), .DialogResult = DialogResult.Cancel}
        AddHandler btnOk.Click, AddressOf OkClick
        Controls.AddRange(New Control() {New Label With {.Text = "User name", .Location = New Point(10, 15), .AutoSize = True}, txtUser,
                                         New Label With {.Text = "Password", .Location = New Point(10, 43), .AutoSize = True}, txtPassword,
                                         btnOk, btnCancel})
        AcceptButton = btnOk
        CancelButton = btnCancel
    End Sub

    Private Sub OkClick(sender As Object, e As EventArgs)
        Dim cfg As CustomProxyCfg = CustomProxyCfg.Default.GetCfg()
        cfg.ProxyUserName = txtUser.Text
        cfg.ProxyPassword = txtPassword.Text
        cfg.SaveCfg()
        cfg.SetGlobalProxy(cfg)
    End Sub
End Class
