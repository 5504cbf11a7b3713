Partial Class SessionExpiredDialog
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As LngSelect.LocalisedControls.Button
    Friend WithEvents cmdOk As LngSelect.LocalisedControls.Button
    Friend WithEvents txtPassword As System.Windows.Forms.MaskedTextBox
    Friend WithEvents lblPassword As LngSelect.LocalisedControls.Label
    Friend WithEvents lblUserNameInfo As LngSelect.LocalisedControls.Label
    Friend WithEvents lblInfo As LngSelect.LocalisedControls.Label

    Private Sub InitializeComponent()
        Me.lblInfo = New LngSelect.LocalisedControls.Label
        Me.lblUserNameInfo = New LngSelect.LocalisedControls.Label
        Me.lblPassword = New LngSelect.LocalisedControls.Label
        Me.txtPassword = New System.Windows.Forms.MaskedTextBox
        Me.cmdOk = New LngSelect.LocalisedControls.Button
        Me.cmdCancel = New LngSelect.LocalisedControls.Button
        Me.lblUserName = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblInfo
        '
        Me.lblInfo.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInfo.LngId = 2299
        Me.lblInfo.Location = New System.Drawing.Point(12, 9)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(415, 57)
        Me.lblInfo.TabIndex = 0
        Me.lblInfo.Text = "Der Vorgang ist aufgrund des aktuellen Zustands des Objekts ungültig."
        '
        'lblUserNameInfo
        '
        Me.lblUserNameInfo.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblUserNameInfo.LngId = 2775
        Me.lblUserNameInfo.Location = New System.Drawing.Point(12, 82)
        Me.lblUserNameInfo.Name = "lblUserNameInfo"
        Me.lblUserNameInfo.Size = New System.Drawing.Size(184, 23)
        Me.lblUserNameInfo.TabIndex = 1
        Me.lblUserNameInfo.Text = "Der Vorgang ist aufgrund des aktuellen Zustands des Objekts ungültig."
        '
        'lblPassword
        '
        Me.lblPassword.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblPassword.LngId = 11
        Me.lblPassword.Location = New System.Drawing.Point(12, 113)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(184, 22)
        Me.lblPassword.TabIndex = 3
        Me.lblPassword.Text = "Der Vorgang ist aufgrund des aktuellen Zustands des Objekts ungültig."
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(202, 113)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(225, 22)
        Me.txtPassword.TabIndex = 4
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'cmdOk
        '
        Me.cmdOk.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cmdOk.LngId = 2
        Me.cmdOk.Location = New System.Drawing.Point(177, 141)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(131, 23)
        Me.cmdOk.TabIndex = 5
        Me.cmdOk.Text = "Der Vorgang ist aufgrund des aktuellen Zustands des Objekts ungültig."
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cmdCancel.LngId = 24
        Me.cmdCancel.Location = New System.Drawing.Point(314, 141)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(113, 23)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "Der Vorgang ist aufgrund des aktuellen Zustands des Objekts ungültig."
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'lblUserName
        '
        Me.lblUserName.Location = New System.Drawing.Point(202, 82)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(225, 23)
        Me.lblUserName.TabIndex = 7
        Me.lblUserName.Text = "Label3"
        '
        'SessionExpiredDialog
        '
        Me.AcceptButton = Me.cmdOk
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(439, 175)
        Me.Controls.Add(Me.lblUserName)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.lblPassword)
        Me.Controls.Add(Me.lblUserNameInfo)
        Me.Controls.Add(Me.lblInfo)
        Me.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SessionExpiredDialog"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
