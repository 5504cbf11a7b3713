<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormLogin
    Inherits Common.Forms.SipSimpleForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormLogin))
    Me.pnlTextBoxSeparator = New System.Windows.Forms.Panel()
    Me.lblPassword = New LngSelect.LocalisedControls.Label()
    Me.txtPassword = New System.Windows.Forms.MaskedTextBox()
    Me.pnlLoginButtons = New System.Windows.Forms.Panel()
    Me.pnlLoginBackground = New System.Windows.Forms.Panel()
    Me.pnlTextBoxSeparator1 = New System.Windows.Forms.Panel()
    Me.chkBxAutoLogin = New System.Windows.Forms.CheckBox()
    Me.btnLogin = New LngSelect.LocalisedControls.SipSimpleButton()
    Me.btnCancel = New LngSelect.LocalisedControls.SipSimpleButton()
    Me.chkBxSvePw = New LngSelect.LocalisedControls.CheckBox()
    Me.cboUserName = New System.Windows.Forms.ComboBox()
    Me.pnlNetLogo = New System.Windows.Forms.Panel()
    Me.picBxNetLogo = New System.Windows.Forms.PictureBox()
    Me.lblLoginInfo = New System.Windows.Forms.Label()
    Me.btnConOpt = New LngSelect.LocalisedControls.SipSimpleButton()
    Me.Label1 = New LngSelect.LocalisedControls.Label()
    Me.lblVersion = New LngSelect.LocalisedControls.Label()
    Me.lblUserName = New LngSelect.LocalisedControls.Label()
    Me.lblInfo = New LngSelect.LocalisedControls.Label()
    Me.pnlTextBoxSeparator.SuspendLayout()
    Me.pnlLoginBackground.SuspendLayout()
    Me.pnlTextBoxSeparator1.SuspendLayout()
    CType(Me.btnLogin, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.pnlNetLogo.SuspendLayout()
    CType(Me.picBxNetLogo, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.btnConOpt, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'pnlTextBoxSeparator
    '
    Me.pnlTextBoxSeparator.Controls.Add(Me.lblPassword)
    Me.pnlTextBoxSeparator.Dock = System.Windows.Forms.DockStyle.Top
    Me.pnlTextBoxSeparator.Location = New System.Drawing.Point(0, 21)
    Me.pnlTextBoxSeparator.Margin = New System.Windows.Forms.Padding(5, 3, 5, 3)
    Me.pnlTextBoxSeparator.Name = "pnlTextBoxSeparator"
    Me.pnlTextBoxSeparator.Size = New System.Drawing.Size(243, 23)
    Me.pnlTextBoxSeparator.TabIndex = 1
    '
    'lblPassword
    '
    Me.lblPassword.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.lblPassword.AutoSize = True
    Me.lblPassword.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.lblPassword.LngId = CType(11, Long)
    Me.lblPassword.Location = New System.Drawing.Point(-3, 7)
    Me.lblPassword.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
    Me.lblPassword.Name = "lblPassword"
    Me.lblPassword.Size = New System.Drawing.Size(63, 13)
    Me.lblPassword.TabIndex = 4
    Me.lblPassword.Text = "Password:"
    Me.lblPassword.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'txtPassword
    '
    Me.txtPassword.BackColor = System.Drawing.Color.White
    Me.txtPassword.Dock = System.Windows.Forms.DockStyle.Top
    Me.txtPassword.Location = New System.Drawing.Point(0, 44)
    Me.txtPassword.Margin = New System.Windows.Forms.Padding(5, 3, 5, 3)
    Me.txtPassword.Name = "txtPassword"
    Me.txtPassword.Size = New System.Drawing.Size(243, 21)
    Me.txtPassword.TabIndex = 2
    Me.txtPassword.UseSystemPasswordChar = True
    '
    'pnlLoginButtons
    '
    Me.pnlLoginButtons.Location = New System.Drawing.Point(0, 131)
    Me.pnlLoginButtons.Margin = New System.Windows.Forms.Padding(5, 3, 5, 3)
    Me.pnlLoginButtons.Name = "pnlLoginButtons"
    Me.pnlLoginButtons.Size = New System.Drawing.Size(243, 23)
    Me.pnlLoginButtons.TabIndex = 6
    '
    'pnlLoginBackground
    '
    Me.pnlLoginBackground.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.pnlLoginBackground.Controls.Add(Me.pnlTextBoxSeparator1)
    Me.pnlLoginBackground.Controls.Add(Me.txtPassword)
    Me.pnlLoginBackground.Controls.Add(Me.pnlTextBoxSeparator)
    Me.pnlLoginBackground.Controls.Add(Me.cboUserName)
    Me.pnlLoginBackground.Controls.Add(Me.pnlLoginButtons)
    Me.pnlLoginBackground.Location = New System.Drawing.Point(217, 43)
    Me.pnlLoginBackground.Margin = New System.Windows.Forms.Padding(5, 3, 5, 3)
    Me.pnlLoginBackground.Name = "pnlLoginBackground"
    Me.pnlLoginBackground.Size = New System.Drawing.Size(243, 131)
    Me.pnlLoginBackground.TabIndex = 6
    '
    'pnlTextBoxSeparator1
    '
    Me.pnlTextBoxSeparator1.Controls.Add(Me.chkBxAutoLogin)
    Me.pnlTextBoxSeparator1.Controls.Add(Me.btnLogin)
    Me.pnlTextBoxSeparator1.Controls.Add(Me.btnCancel)
    Me.pnlTextBoxSeparator1.Controls.Add(Me.chkBxSvePw)
    Me.pnlTextBoxSeparator1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.pnlTextBoxSeparator1.Location = New System.Drawing.Point(0, 65)
    Me.pnlTextBoxSeparator1.Margin = New System.Windows.Forms.Padding(5, 3, 5, 3)
    Me.pnlTextBoxSeparator1.Name = "pnlTextBoxSeparator1"
    Me.pnlTextBoxSeparator1.Size = New System.Drawing.Size(243, 66)
    Me.pnlTextBoxSeparator1.TabIndex = 5
    '
    'chkBxAutoLogin
    '
    Me.chkBxAutoLogin.AutoSize = True
    Me.chkBxAutoLogin.Location = New System.Drawing.Point(158, 3)
    Me.chkBxAutoLogin.Name = "chkBxAutoLogin"
    Me.chkBxAutoLogin.Size = New System.Drawing.Size(82, 17)
    Me.chkBxAutoLogin.TabIndex = 15
    Me.chkBxAutoLogin.Text = "auto login"
    Me.chkBxAutoLogin.UseVisualStyleBackColor = True
    '
    'btnLogin
    '
    Me.btnLogin.AllowDrag = False
    Me.btnLogin.BackColor = System.Drawing.SystemColors.Control
    Me.btnLogin.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
    Me.btnLogin.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
    Me.btnLogin.ButtonText = "Login"
    Me.btnLogin.Checked = False
    Me.btnLogin.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
    Me.btnLogin.DrawEdge = True
    Me.btnLogin.FixedBackColor = System.Drawing.SystemColors.Control
    Me.btnLogin.FixedMStat = Common.Controls.Constants.MouseState.NONE
    Me.btnLogin.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnLogin.GlowEnabled = False
    Me.btnLogin.Image = Nothing
    Me.btnLogin.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.right
    Me.btnLogin.LngId = CType(2180, Long)
    Me.btnLogin.Location = New System.Drawing.Point(33, 36)
    Me.btnLogin.Margin = New System.Windows.Forms.Padding(5, 3, 5, 3)
    Me.btnLogin.Name = "btnLogin"
    Me.btnLogin.PaintBorder = True
    Me.btnLogin.ShowFocus = True
    Me.btnLogin.Size = New System.Drawing.Size(80, 23)
    Me.btnLogin.TabIndex = 0
    Me.btnLogin.Text = "Login"
    Me.btnLogin.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.Center
    Me.btnLogin.ToolTip = ""
    Me.btnLogin.UseFixedBackColor = False
    '
    'btnCancel
    '
    Me.btnCancel.AllowDrag = False
    Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
    Me.btnCancel.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
    Me.btnCancel.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
    Me.btnCancel.ButtonText = "Cancel"
    Me.btnCancel.Checked = False
    Me.btnCancel.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
    Me.btnCancel.DrawEdge = True
    Me.btnCancel.FixedBackColor = System.Drawing.SystemColors.Control
    Me.btnCancel.FixedMStat = Common.Controls.Constants.MouseState.NONE
    Me.btnCancel.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnCancel.GlowEnabled = False
    Me.btnCancel.Image = Nothing
    Me.btnCancel.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.right
    Me.btnCancel.LngId = CType(24, Long)
    Me.btnCancel.Location = New System.Drawing.Point(130, 36)
    Me.btnCancel.Margin = New System.Windows.Forms.Padding(5, 3, 5, 3)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.PaintBorder = True
    Me.btnCancel.ShowFocus = True
    Me.btnCancel.Size = New System.Drawing.Size(80, 23)
    Me.btnCancel.TabIndex = 1
    Me.btnCancel.Text = "Cancel"
    Me.btnCancel.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.Center
    Me.btnCancel.ToolTip = ""
    Me.btnCancel.UseFixedBackColor = False
    '
    'chkBxSvePw
    '
    Me.chkBxSvePw.AutoSize = True
    Me.chkBxSvePw.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.chkBxSvePw.LngId = CType(1, Long)
    Me.chkBxSvePw.Location = New System.Drawing.Point(0, 3)
    Me.chkBxSvePw.Margin = New System.Windows.Forms.Padding(5, 3, 5, 3)
    Me.chkBxSvePw.Name = "chkBxSvePw"
    Me.chkBxSvePw.Size = New System.Drawing.Size(136, 17)
    Me.chkBxSvePw.TabIndex = 7
    Me.chkBxSvePw.Text = "save password"
    Me.chkBxSvePw.UseVisualStyleBackColor = True
    '
    'cboUserName
    '
    Me.cboUserName.Dock = System.Windows.Forms.DockStyle.Top
    Me.cboUserName.FormattingEnabled = True
    Me.cboUserName.Location = New System.Drawing.Point(0, 0)
    Me.cboUserName.Name = "cboUserName"
    Me.cboUserName.Size = New System.Drawing.Size(243, 21)
    Me.cboUserName.TabIndex = 1
    '
    'pnlNetLogo
    '
    Me.pnlNetLogo.Controls.Add(Me.picBxNetLogo)
    Me.pnlNetLogo.Dock = System.Windows.Forms.DockStyle.Left
    Me.pnlNetLogo.Location = New System.Drawing.Point(0, 0)
    Me.pnlNetLogo.Name = "pnlNetLogo"
    Me.pnlNetLogo.Size = New System.Drawing.Size(206, 218)
    Me.pnlNetLogo.TabIndex = 13
    '
    'picBxNetLogo
    '
    Me.picBxNetLogo.Location = New System.Drawing.Point(26, 12)
    Me.picBxNetLogo.Name = "picBxNetLogo"
    Me.picBxNetLogo.Size = New System.Drawing.Size(180, 185)
    Me.picBxNetLogo.TabIndex = 0
    Me.picBxNetLogo.TabStop = False
    '
    'lblLoginInfo
    '
    Me.lblLoginInfo.AutoSize = True
    Me.lblLoginInfo.Location = New System.Drawing.Point(214, 196)
    Me.lblLoginInfo.Name = "lblLoginInfo"
    Me.lblLoginInfo.Size = New System.Drawing.Size(0, 13)
    Me.lblLoginInfo.TabIndex = 14
    '
    'btnConOpt
    '
    Me.btnConOpt.AllowDrag = False
    Me.btnConOpt.BackColor = System.Drawing.SystemColors.Control
    Me.btnConOpt.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
    Me.btnConOpt.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
    Me.btnConOpt.ButtonText = "Options"
    Me.btnConOpt.Checked = False
    Me.btnConOpt.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
    Me.btnConOpt.DrawEdge = True
    Me.btnConOpt.FixedBackColor = System.Drawing.SystemColors.Control
    Me.btnConOpt.FixedMStat = Common.Controls.Constants.MouseState.NONE
    Me.btnConOpt.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnConOpt.GlowEnabled = False
    Me.btnConOpt.Image = Nothing
    Me.btnConOpt.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.right
    Me.btnConOpt.LngId = 8
    Me.btnConOpt.Location = New System.Drawing.Point(470, 144)
    Me.btnConOpt.Margin = New System.Windows.Forms.Padding(5, 3, 5, 3)
    Me.btnConOpt.Name = "btnConOpt"
    Me.btnConOpt.PaintBorder = True
    Me.btnConOpt.ShowFocus = True
    Me.btnConOpt.Size = New System.Drawing.Size(91, 23)
    Me.btnConOpt.TabIndex = 11
    Me.btnConOpt.Text = "Options"
    Me.btnConOpt.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.Center
    Me.btnConOpt.ToolTip = ""
    Me.btnConOpt.UseFixedBackColor = False
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.Label1.LngId = 0
    Me.Label1.Location = New System.Drawing.Point(432, 196)
    Me.Label1.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(54, 13)
    Me.Label1.TabIndex = 12
    Me.Label1.Text = "version:"
    '
    'lblVersion
    '
    Me.lblVersion.AutoSize = True
    Me.lblVersion.Font = New System.Drawing.Font("Verdana", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblVersion.LngId = 0
    Me.lblVersion.Location = New System.Drawing.Point(505, 197)
    Me.lblVersion.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
    Me.lblVersion.Name = "lblVersion"
    Me.lblVersion.Size = New System.Drawing.Size(56, 12)
    Me.lblVersion.TabIndex = 9
    Me.lblVersion.Text = "versionNo"
    '
    'lblUserName
    '
    Me.lblUserName.AutoSize = True
    Me.lblUserName.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.lblUserName.LngId = CType(12, Long)
    Me.lblUserName.Location = New System.Drawing.Point(214, 27)
    Me.lblUserName.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
    Me.lblUserName.Name = "lblUserName"
    Me.lblUserName.Size = New System.Drawing.Size(95, 13)
    Me.lblUserName.TabIndex = 4
    Me.lblUserName.Text = "User Name:"
    Me.lblUserName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'lblInfo
    '
    Me.lblInfo.AutoSize = True
    Me.lblInfo.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.lblInfo.LngId = 0
    Me.lblInfo.Location = New System.Drawing.Point(214, 9)
    Me.lblInfo.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
    Me.lblInfo.Name = "lblInfo"
    Me.lblInfo.Size = New System.Drawing.Size(43, 13)
    Me.lblInfo.TabIndex = 15
    Me.lblInfo.Text = "lblInfo"
    Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'FormLogin
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(575, 218)
    Me.Controls.Add(Me.lblInfo)
    Me.Controls.Add(Me.lblLoginInfo)
    Me.Controls.Add(Me.pnlNetLogo)
    Me.Controls.Add(Me.btnConOpt)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.lblVersion)
    Me.Controls.Add(Me.pnlLoginBackground)
    Me.Controls.Add(Me.lblUserName)
    Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Margin = New System.Windows.Forms.Padding(5, 3, 5, 3)
    Me.MaximizeBox = False
    Me.MaximumSize = New System.Drawing.Size(591, 257)
    Me.MinimumSize = New System.Drawing.Size(591, 257)
    Me.Name = "FormLogin"
    Me.Text = "Invention Navigator Portable"
    Me.pnlTextBoxSeparator.ResumeLayout(False)
    Me.pnlTextBoxSeparator.PerformLayout()
    Me.pnlLoginBackground.ResumeLayout(False)
    Me.pnlLoginBackground.PerformLayout()
    Me.pnlTextBoxSeparator1.ResumeLayout(False)
    Me.pnlTextBoxSeparator1.PerformLayout()
    CType(Me.btnLogin, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).EndInit()
    Me.pnlNetLogo.ResumeLayout(False)
    CType(Me.picBxNetLogo, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.btnConOpt, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents lblUserName As LngSelect.LocalisedControls.Label
  Friend WithEvents btnLogin As LngSelect.LocalisedControls.SipSimpleButton
  Friend WithEvents btnCancel As LngSelect.LocalisedControls.SipSimpleButton
  Friend WithEvents lblVersion As LngSelect.LocalisedControls.Label
  Friend WithEvents btnConOpt As LngSelect.LocalisedControls.SipSimpleButton
  Friend WithEvents Label1 As LngSelect.LocalisedControls.Label
  Friend WithEvents pnlTextBoxSeparator As System.Windows.Forms.Panel
  Friend WithEvents lblPassword As LngSelect.LocalisedControls.Label
  Friend WithEvents txtPassword As System.Windows.Forms.MaskedTextBox
  Friend WithEvents pnlLoginButtons As System.Windows.Forms.Panel
  Friend WithEvents pnlLoginBackground As System.Windows.Forms.Panel
  Friend WithEvents chkBxSvePw As LngSelect.LocalisedControls.CheckBox
  Friend WithEvents pnlTextBoxSeparator1 As System.Windows.Forms.Panel
  Friend WithEvents pnlNetLogo As System.Windows.Forms.Panel
  Friend WithEvents picBxNetLogo As System.Windows.Forms.PictureBox
  Friend WithEvents chkBxAutoLogin As System.Windows.Forms.CheckBox
  Friend WithEvents cboUserName As System.Windows.Forms.ComboBox
  Friend WithEvents lblLoginInfo As System.Windows.Forms.Label
  Friend WithEvents lblInfo As LngSelect.LocalisedControls.Label

End Class
