' FormClickOnceUpdate: the small window PortableVersionManager shows while a ClickOnce update runs
' (its message label lblMsg). No part held it.
Public Class FormClickOnceUpdate
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblMsg As System.Windows.Forms.Label

    Public Sub New()
        lblMsg = New System.Windows.Forms.Label()
        lblMsg.Dock = DockStyle.Fill
        lblMsg.TextAlign = ContentAlignment.MiddleCenter
        lblMsg.Text = "Updating Invention Navigator Portable..."
        Controls.Add(lblMsg)
        ClientSize = New Size(320, 90)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        Text = "Update"
    End Sub
End Class
