<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormConOptions
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormConOptions))
        Me.txtProxyAdr = New System.Windows.Forms.TextBox()
        Me.txtProxyPort = New System.Windows.Forms.TextBox()
        Me.txtProxyUsr = New System.Windows.Forms.TextBox()
        Me.Label1 = New LngSelect.LocalisedControls.Label()
        Me.Label2 = New LngSelect.LocalisedControls.Label()
        Me.Label3 = New LngSelect.LocalisedControls.Label()
        Me.Label4 = New LngSelect.LocalisedControls.Label()
        Me.pnlProxy = New System.Windows.Forms.Panel()
        Me.txtProxyPwd = New System.Windows.Forms.MaskedTextBox()
        Me.Label6 = New LngSelect.LocalisedControls.Label()
        Me.Label5 = New LngSelect.LocalisedControls.Label()
        Me.lblStat = New LngSelect.LocalisedControls.Label()
        Me.btnOk = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.btnAbort = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.pnlProxy.SuspendLayout()
        CType(Me.btnOk, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnAbort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtProxyAdr
        '
        Me.txtProxyAdr.Location = New System.Drawing.Point(91, 29)
        Me.txtProxyAdr.Name = "txtProxyAdr"
        Me.txtProxyAdr.Size = New System.Drawing.Size(230, 21)
        Me.txtProxyAdr.TabIndex = 0
        '
        'txtProxyPort
        '
        Me.txtProxyPort.Location = New System.Drawing.Point(91, 55)
        Me.txtProxyPort.Name = "txtProxyPort"
        Me.txtProxyPort.Size = New System.Drawing.Size(77, 21)
        Me.txtProxyPort.TabIndex = 1
        '
        'txtProxyUsr
        '
        Me.txtProxyUsr.Location = New System.Drawing.Point(91, 128)
        Me.txtProxyUsr.Name = "txtProxyUsr"
        Me.txtProxyUsr.Size = New System.Drawing.Size(230, 21)
        Me.txtProxyUsr.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.Label1.LngId = 2813L
        Me.Label1.Location = New System.Drawing.Point(29, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "proxy settings"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.Label2.LngId = 2814L
        Me.Label2.Location = New System.Drawing.Point(33, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(52, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "address"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.Label3.LngId = 1562L
        Me.Label3.Location = New System.Drawing.Point(55, 58)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(30, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "port"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.Label4.LngId = 0L
        Me.Label4.Location = New System.Drawing.Point(22, 131)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "username"
        '
        'pnlProxy
        '
        Me.pnlProxy.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlProxy.Controls.Add(Me.txtProxyPwd)
        Me.pnlProxy.Controls.Add(Me.Label6)
        Me.pnlProxy.Controls.Add(Me.Label5)
        Me.pnlProxy.Controls.Add(Me.Label4)
        Me.pnlProxy.Controls.Add(Me.txtProxyAdr)
        Me.pnlProxy.Controls.Add(Me.Label3)
        Me.pnlProxy.Controls.Add(Me.txtProxyPort)
        Me.pnlProxy.Controls.Add(Me.Label2)
        Me.pnlProxy.Controls.Add(Me.txtProxyUsr)
        Me.pnlProxy.Location = New System.Drawing.Point(14, 12)
        Me.pnlProxy.Name = "pnlProxy"
        Me.pnlProxy.Size = New System.Drawing.Size(345, 199)
        Me.pnlProxy.TabIndex = 8
        '
        'txtProxyPwd
        '
        Me.txtProxyPwd.Location = New System.Drawing.Point(91, 154)
        Me.txtProxyPwd.Name = "txtProxyPwd"
        Me.txtProxyPwd.Size = New System.Drawing.Size(230, 21)
        Me.txtProxyPwd.TabIndex = 10
        Me.txtProxyPwd.UseSystemPasswordChar = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.Label6.LngId = 2815L
        Me.Label6.Location = New System.Drawing.Point(15, 103)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(87, 13)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "authentication"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.Label5.LngId = 0L
        Me.Label5.Location = New System.Drawing.Point(23, 157)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(61, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "password"
        '
        'lblStat
        '
        Me.lblStat.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblStat.LngId = 335L
        Me.lblStat.Location = New System.Drawing.Point(14, 214)
        Me.lblStat.Name = "lblStat"
        Me.lblStat.Size = New System.Drawing.Size(345, 38)
        Me.lblStat.TabIndex = 11
        Me.lblStat.Text = "-"
        '
        'btnOk
        '
        Me.btnOk.AllowDrag = False
        Me.btnOk.BackColor = System.Drawing.SystemColors.Control
        Me.btnOk.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnOk.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnOk.ButtonText = "Ok"
        Me.btnOk.Checked = False
        Me.btnOk.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnOk.DrawEdge = True
        Me.btnOk.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnOk.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.btnOk.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOk.GlowEnabled = False
        Me.btnOk.Image = Nothing
        Me.btnOk.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnOk.LngId = 122L
        Me.btnOk.Location = New System.Drawing.Point(121, 255)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.PaintBorder = True
        Me.btnOk.ShowFocus = True
        Me.btnOk.Size = New System.Drawing.Size(114, 23)
        Me.btnOk.TabIndex = 12
        Me.btnOk.Text = "Ok"
        Me.btnOk.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.btnOk.ToolTip = ""
        Me.btnOk.UseFixedBackColor = False
        '
        'btnAbort
        '
        Me.btnAbort.AllowDrag = False
        Me.btnAbort.BackColor = System.Drawing.SystemColors.Control
        Me.btnAbort.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnAbort.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnAbort.ButtonText = "Cancel"
        Me.btnAbort.Checked = False
        Me.btnAbort.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnAbort.DrawEdge = True
        Me.btnAbort.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnAbort.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.btnAbort.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAbort.GlowEnabled = False
        Me.btnAbort.Image = Nothing
        Me.btnAbort.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnAbort.LngId = 24L
        Me.btnAbort.Location = New System.Drawing.Point(241, 255)
        Me.btnAbort.Name = "btnAbort"
        Me.btnAbort.PaintBorder = True
        Me.btnAbort.ShowFocus = True
        Me.btnAbort.Size = New System.Drawing.Size(118, 23)
        Me.btnAbort.TabIndex = 13
        Me.btnAbort.Text = "Cancel"
        Me.btnAbort.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.btnAbort.ToolTip = ""
        Me.btnAbort.UseFixedBackColor = False
        '
        'FormConOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(371, 290)
        Me.Controls.Add(Me.btnAbort)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.lblStat)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.pnlProxy)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormConOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "connection options"
        Me.pnlProxy.ResumeLayout(False)
        Me.pnlProxy.PerformLayout()
        CType(Me.btnOk, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnAbort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtProxyAdr As System.Windows.Forms.TextBox
    Friend WithEvents txtProxyPort As System.Windows.Forms.TextBox
    Friend WithEvents txtProxyUsr As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As LngSelect.LocalisedControls.Label
    Friend WithEvents Label2 As LngSelect.LocalisedControls.Label
    Friend WithEvents Label3 As LngSelect.LocalisedControls.Label
    Friend WithEvents Label4 As LngSelect.LocalisedControls.Label
    Friend WithEvents pnlProxy As System.Windows.Forms.Panel
    Friend WithEvents Label5 As LngSelect.LocalisedControls.Label
    Friend WithEvents Label6 As LngSelect.LocalisedControls.Label
    Friend WithEvents txtProxyPwd As System.Windows.Forms.MaskedTextBox
    Friend WithEvents lblStat As LngSelect.LocalisedControls.Label
    Friend WithEvents btnOk As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents btnAbort As LngSelect.LocalisedControls.SipSimpleButton
End Class
