Imports LngSelect.LocalisedControls

Partial Class FilterDialog
    Inherits System.Windows.Forms.Form

#Region "Windows Form-Designer generierter Code"

    Friend WithEvents cmdCancel As LngSelect.LocalisedControls.SipSimpleButton

    Friend WithEvents cbMatchCase As LngSelect.LocalisedControls.CheckBox

    Friend WithEvents cmdHelpRegex As Common.Controls.SipSimpleButton
    Friend WithEvents cmdHelpWildcard As Common.Controls.SipSimpleButton
    Friend WithEvents cmdHelpContains As Common.Controls.SipSimpleButton
    Friend WithEvents cmdOK As LngSelect.LocalisedControls.SipSimpleButton

    Friend WithEvents txtExpression As System.Windows.Forms.TextBox

    Friend WithEvents rbRegex As LngSelect.LocalisedControls.RadioButton

    Friend WithEvents rbSimple As LngSelect.LocalisedControls.RadioButton

    Friend WithEvents rbWildcard As LngSelect.LocalisedControls.RadioButton

    Friend WithEvents lblExpression As LngSelect.LocalisedControls.Label

    Private Sub InitializeComponent()
        Me.lblExpression = New LngSelect.LocalisedControls.Label
        Me.rbWildcard = New LngSelect.LocalisedControls.RadioButton
        Me.rbSimple = New LngSelect.LocalisedControls.RadioButton
        Me.rbRegex = New LngSelect.LocalisedControls.RadioButton
        Me.txtExpression = New System.Windows.Forms.TextBox
        Me.cmdOK = New LngSelect.LocalisedControls.SipSimpleButton
        Me.cmdCancel = New LngSelect.LocalisedControls.SipSimpleButton
        Me.cbMatchCase = New LngSelect.LocalisedControls.CheckBox
        Me.cmdHelpRegex = New Common.Controls.SipSimpleButton
        Me.cmdHelpWildcard = New Common.Controls.SipSimpleButton
        Me.cmdHelpContains = New Common.Controls.SipSimpleButton
        CType(Me.cmdOK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdHelpRegex, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdHelpWildcard, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdHelpContains, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblExpression
        '
        Me.lblExpression.AutoSize = True
        Me.lblExpression.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblExpression.LngId = 0
        Me.lblExpression.Location = New System.Drawing.Point(12, 34)
        Me.lblExpression.Name = "lblExpression"
        Me.lblExpression.Size = New System.Drawing.Size(69, 13)
        Me.lblExpression.TabIndex = 0
        Me.lblExpression.Text = "Expression"
        '
        'rbWildcard
        '
        Me.rbWildcard.AutoSize = True
        Me.rbWildcard.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.rbWildcard.LngId = 0
        Me.rbWildcard.Location = New System.Drawing.Point(107, 105)
        Me.rbWildcard.Name = "rbWildcard"
        Me.rbWildcard.Size = New System.Drawing.Size(74, 17)
        Me.rbWildcard.TabIndex = 1
        Me.rbWildcard.TabStop = True
        Me.rbWildcard.Text = "Wildcard"
        Me.rbWildcard.UseVisualStyleBackColor = True
        '
        'rbSimple
        '
        Me.rbSimple.AutoSize = True
        Me.rbSimple.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.rbSimple.LngId = 0
        Me.rbSimple.Location = New System.Drawing.Point(106, 82)
        Me.rbSimple.Name = "rbSimple"
        Me.rbSimple.Size = New System.Drawing.Size(75, 17)
        Me.rbSimple.TabIndex = 2
        Me.rbSimple.TabStop = True
        Me.rbSimple.Text = "Contains"
        Me.rbSimple.UseVisualStyleBackColor = True
        '
        'rbRegex
        '
        Me.rbRegex.AutoSize = True
        Me.rbRegex.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.rbRegex.LngId = 2449
        Me.rbRegex.Location = New System.Drawing.Point(107, 128)
        Me.rbRegex.Name = "rbRegex"
        Me.rbRegex.Size = New System.Drawing.Size(135, 17)
        Me.rbRegex.TabIndex = 3
        Me.rbRegex.TabStop = True
        Me.rbRegex.Text = "Regular expression"
        Me.rbRegex.UseVisualStyleBackColor = True
        '
        'txtExpression
        '
        Me.txtExpression.Font = New System.Drawing.Font("Courier New", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtExpression.Location = New System.Drawing.Point(106, 29)
        Me.txtExpression.Name = "txtExpression"
        Me.txtExpression.Size = New System.Drawing.Size(357, 24)
        Me.txtExpression.TabIndex = 4
        '
        'cmdOK
        '
        Me.cmdOK.AllowDrag = False
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.cmdOK.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.cmdOK.ButtonText = ""
        Me.cmdOK.Checked = False
        Me.cmdOK.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.cmdOK.DrawEdge = True
        Me.cmdOK.FixedBackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.cmdOK.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.cmdOK.GlowEnabled = False
        Me.cmdOK.Image = Nothing
        Me.cmdOK.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.Center
        Me.cmdOK.LngId = 122
        Me.cmdOK.Location = New System.Drawing.Point(175, 168)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.PaintBorder = True
        Me.cmdOK.ShowFocus = True
        Me.cmdOK.Size = New System.Drawing.Size(141, 29)
        Me.cmdOK.TabIndex = 5
        Me.cmdOK.Text = "OK"
        Me.cmdOK.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.cmdOK.ToolTip = ""
        Me.cmdOK.UseFixedBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.AllowDrag = False
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.cmdCancel.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.cmdCancel.ButtonText = ""
        Me.cmdCancel.Checked = False
        Me.cmdCancel.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.cmdCancel.DrawEdge = True
        Me.cmdCancel.FixedBackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.cmdCancel.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.cmdCancel.GlowEnabled = False
        Me.cmdCancel.Image = Nothing
        Me.cmdCancel.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.Center
        Me.cmdCancel.LngId = 24
        Me.cmdCancel.Location = New System.Drawing.Point(322, 168)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.PaintBorder = True
        Me.cmdCancel.ShowFocus = True
        Me.cmdCancel.Size = New System.Drawing.Size(141, 29)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.cmdCancel.ToolTip = ""
        Me.cmdCancel.UseFixedBackColor = False
        '
        'cbMatchCase
        '
        Me.cbMatchCase.AutoSize = True
        Me.cbMatchCase.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cbMatchCase.LngId = 306
        Me.cbMatchCase.Location = New System.Drawing.Point(106, 59)
        Me.cbMatchCase.Name = "cbMatchCase"
        Me.cbMatchCase.Size = New System.Drawing.Size(106, 17)
        Me.cbMatchCase.TabIndex = 7
        Me.cbMatchCase.Text = "case sensitive"
        Me.cbMatchCase.UseVisualStyleBackColor = True
        '
        'cmdHelpRegex
        '
        Me.cmdHelpRegex.AllowDrag = False
        Me.cmdHelpRegex.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelpRegex.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.cmdHelpRegex.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.cmdHelpRegex.ButtonText = ""
        Me.cmdHelpRegex.Checked = False
        Me.cmdHelpRegex.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.cmdHelpRegex.DrawEdge = True
        Me.cmdHelpRegex.FixedBackColor = System.Drawing.SystemColors.Control
        Me.cmdHelpRegex.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.cmdHelpRegex.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.cmdHelpRegex.GlowEnabled = False
        Me.cmdHelpRegex.Image = Nothing
        Me.cmdHelpRegex.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.Center
        Me.cmdHelpRegex.Location = New System.Drawing.Point(45, 128)
        Me.cmdHelpRegex.Name = "cmdHelpRegex"
        Me.cmdHelpRegex.PaintBorder = True
        Me.cmdHelpRegex.ShowFocus = True
        Me.cmdHelpRegex.Size = New System.Drawing.Size(36, 17)
        Me.cmdHelpRegex.TabIndex = 8
        Me.cmdHelpRegex.Text = "?"
        Me.cmdHelpRegex.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.cmdHelpRegex.ToolTip = ""
        Me.cmdHelpRegex.UseFixedBackColor = False
        '
        'cmdHelpWildcard
        '
        Me.cmdHelpWildcard.AllowDrag = False
        Me.cmdHelpWildcard.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelpWildcard.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.cmdHelpWildcard.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.cmdHelpWildcard.ButtonText = ""
        Me.cmdHelpWildcard.Checked = False
        Me.cmdHelpWildcard.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.cmdHelpWildcard.DrawEdge = True
        Me.cmdHelpWildcard.FixedBackColor = System.Drawing.SystemColors.Control
        Me.cmdHelpWildcard.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.cmdHelpWildcard.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.cmdHelpWildcard.GlowEnabled = False
        Me.cmdHelpWildcard.Image = Nothing
        Me.cmdHelpWildcard.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.Center
        Me.cmdHelpWildcard.Location = New System.Drawing.Point(45, 105)
        Me.cmdHelpWildcard.Name = "cmdHelpWildcard"
        Me.cmdHelpWildcard.PaintBorder = True
        Me.cmdHelpWildcard.ShowFocus = True
        Me.cmdHelpWildcard.Size = New System.Drawing.Size(36, 17)
        Me.cmdHelpWildcard.TabIndex = 9
        Me.cmdHelpWildcard.Text = "?"
        Me.cmdHelpWildcard.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.cmdHelpWildcard.ToolTip = ""
        Me.cmdHelpWildcard.UseFixedBackColor = False
        '
        'cmdHelpContains
        '
        Me.cmdHelpContains.AllowDrag = False
        Me.cmdHelpContains.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelpContains.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.cmdHelpContains.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.cmdHelpContains.ButtonText = ""
        Me.cmdHelpContains.Checked = False
        Me.cmdHelpContains.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.cmdHelpContains.DrawEdge = True
        Me.cmdHelpContains.FixedBackColor = System.Drawing.SystemColors.Control
        Me.cmdHelpContains.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.cmdHelpContains.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.cmdHelpContains.GlowEnabled = False
        Me.cmdHelpContains.Image = Nothing
        Me.cmdHelpContains.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.Center
        Me.cmdHelpContains.Location = New System.Drawing.Point(45, 82)
        Me.cmdHelpContains.Name = "cmdHelpContains"
        Me.cmdHelpContains.PaintBorder = True
        Me.cmdHelpContains.ShowFocus = True
        Me.cmdHelpContains.Size = New System.Drawing.Size(36, 17)
        Me.cmdHelpContains.TabIndex = 10
        Me.cmdHelpContains.Text = "?"
        Me.cmdHelpContains.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.cmdHelpContains.ToolTip = ""
        Me.cmdHelpContains.UseFixedBackColor = False
        '
        'FilterDialog
        '
        Me.ClientSize = New System.Drawing.Size(478, 209)
        Me.Controls.Add(Me.cmdHelpContains)
        Me.Controls.Add(Me.cmdHelpWildcard)
        Me.Controls.Add(Me.cmdHelpRegex)
        Me.Controls.Add(Me.cbMatchCase)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtExpression)
        Me.Controls.Add(Me.rbRegex)
        Me.Controls.Add(Me.rbSimple)
        Me.Controls.Add(Me.rbWildcard)
        Me.Controls.Add(Me.lblExpression)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FilterDialog"
        Me.Text = "Filter"
        CType(Me.cmdOK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdCancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdHelpRegex, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdHelpWildcard, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdHelpContains, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
