<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSelectIPC
    Inherits Common.Forms.SipSimpleForm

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
        Me.btnCancel = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.lblStat = New LngSelect.LocalisedControls.Label()
        Me.btnOk = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.ipcTree = New System.Windows.Forms.TreeView()
        Me.btnClear = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.btnFind = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.txtFind = New System.Windows.Forms.TextBox()
        Me.chkSmart = New LngSelect.LocalisedControls.CheckBox()
        Me.chkIco = New LngSelect.LocalisedControls.CheckBox()
        Me.chkIpc = New LngSelect.LocalisedControls.CheckBox()
        Me.chkEcla = New LngSelect.LocalisedControls.CheckBox()
        Me.chkCpc = New LngSelect.LocalisedControls.CheckBox()
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnOk, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnClear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnFind, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.AllowDrag = False
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnCancel.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnCancel.ButtonText = "24"
        Me.btnCancel.Checked = False
        Me.btnCancel.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnCancel.DrawEdge = True
        Me.btnCancel.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnCancel.FixedMStat = Common.Controls.Constants.MouseState.None
        Me.btnCancel.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.GlowEnabled = False
        Me.btnCancel.Image = Nothing
        Me.btnCancel.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.Right
        Me.btnCancel.LngId = CType(24, Long)
        Me.btnCancel.Location = New System.Drawing.Point(690, 611)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.PaintBorder = True
        Me.btnCancel.ShowFocus = True
        Me.btnCancel.Size = New System.Drawing.Size(106, 23)
        Me.btnCancel.TabIndex = 15
        Me.btnCancel.Text = "Abbrechen"
        Me.btnCancel.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.btnCancel.ToolTip = ""
        Me.btnCancel.UseFixedBackColor = False
        '
        'lblStat
        '
        Me.lblStat.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblStat.AutoSize = True
        Me.lblStat.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblStat.LngId = CType(0, Long)
        Me.lblStat.Location = New System.Drawing.Point(10, 629)
        Me.lblStat.Name = "lblStat"
        Me.lblStat.Size = New System.Drawing.Size(0, 13)
        Me.lblStat.TabIndex = 14
        '
        'btnOk
        '
        Me.btnOk.AllowDrag = False
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.BackColor = System.Drawing.Color.Transparent
        Me.btnOk.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnOk.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnOk.ButtonText = "OK"
        Me.btnOk.Checked = False
        Me.btnOk.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnOk.DrawEdge = True
        Me.btnOk.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnOk.FixedMStat = Common.Controls.Constants.MouseState.None
        Me.btnOk.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOk.GlowEnabled = False
        Me.btnOk.Image = Nothing
        Me.btnOk.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.Right
        Me.btnOk.LngId = CType(2631, Long)
        Me.btnOk.Location = New System.Drawing.Point(514, 611)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.PaintBorder = True
        Me.btnOk.ShowFocus = True
        Me.btnOk.Size = New System.Drawing.Size(169, 23)
        Me.btnOk.TabIndex = 13
        Me.btnOk.Text = "Zur Suche hinzufügen"
        Me.btnOk.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.btnOk.ToolTip = ""
        Me.btnOk.UseFixedBackColor = False
        '
        'ipcTree
        '
        Me.ipcTree.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ipcTree.CheckBoxes = True
        Me.ipcTree.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.ipcTree.ItemHeight = 20
        Me.ipcTree.Location = New System.Drawing.Point(10, 52)
        Me.ipcTree.Name = "ipcTree"
        Me.ipcTree.Size = New System.Drawing.Size(786, 553)
        Me.ipcTree.TabIndex = 12
        '
        'btnClear
        '
        Me.btnClear.AllowDrag = False
        Me.btnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClear.BackColor = System.Drawing.Color.Transparent
        Me.btnClear.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnClear.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnClear.ButtonText = "270"
        Me.btnClear.Checked = False
        Me.btnClear.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnClear.DrawEdge = True
        Me.btnClear.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnClear.FixedMStat = Common.Controls.Constants.MouseState.None
        Me.btnClear.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClear.GlowEnabled = False
        Me.btnClear.Image = Nothing
        Me.btnClear.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.Right
        Me.btnClear.LngId = CType(270, Long)
        Me.btnClear.Location = New System.Drawing.Point(708, 26)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.PaintBorder = True
        Me.btnClear.ShowFocus = True
        Me.btnClear.Size = New System.Drawing.Size(87, 23)
        Me.btnClear.TabIndex = 11
        Me.btnClear.Text = "Leeren"
        Me.btnClear.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.btnClear.ToolTip = ""
        Me.btnClear.UseFixedBackColor = False
        '
        'btnFind
        '
        Me.btnFind.AllowDrag = False
        Me.btnFind.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFind.BackColor = System.Drawing.Color.Transparent
        Me.btnFind.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnFind.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnFind.ButtonText = "985"
        Me.btnFind.Checked = False
        Me.btnFind.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnFind.DrawEdge = True
        Me.btnFind.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnFind.FixedMStat = Common.Controls.Constants.MouseState.None
        Me.btnFind.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFind.GlowEnabled = False
        Me.btnFind.Image = Nothing
        Me.btnFind.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.Right
        Me.btnFind.LngId = CType(985, Long)
        Me.btnFind.Location = New System.Drawing.Point(614, 26)
        Me.btnFind.Name = "btnFind"
        Me.btnFind.PaintBorder = True
        Me.btnFind.ShowFocus = True
        Me.btnFind.Size = New System.Drawing.Size(87, 23)
        Me.btnFind.TabIndex = 10
        Me.btnFind.Text = "Suchen"
        Me.btnFind.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.btnFind.ToolTip = ""
        Me.btnFind.UseFixedBackColor = False
        '
        'txtFind
        '
        Me.txtFind.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFind.Location = New System.Drawing.Point(237, 26)
        Me.txtFind.Name = "txtFind"
        Me.txtFind.Size = New System.Drawing.Size(369, 21)
        Me.txtFind.TabIndex = 9
        '
        'chkSmart
        '
        Me.chkSmart.AutoSize = True
        Me.chkSmart.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkSmart.LngId = CType(1751, Long)
        Me.chkSmart.Location = New System.Drawing.Point(10, 10)
        Me.chkSmart.Name = "chkSmart"
        Me.chkSmart.Size = New System.Drawing.Size(96, 17)
        Me.chkSmart.TabIndex = 8
        Me.chkSmart.Text = "smart select"
        Me.chkSmart.UseVisualStyleBackColor = True
        '
        'chkIco
        '
        Me.chkIco.AutoSize = True
        Me.chkIco.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkIco.ForeColor = System.Drawing.Color.Green
        Me.chkIco.LngId = CType(0, Long)
        Me.chkIco.Location = New System.Drawing.Point(182, 32)
        Me.chkIco.Name = "chkIco"
        Me.chkIco.Size = New System.Drawing.Size(49, 17)
        Me.chkIco.TabIndex = 16
        Me.chkIco.Text = "ICO"
        Me.chkIco.UseVisualStyleBackColor = True
        '
        'chkIpc
        '
        Me.chkIpc.AutoSize = True
        Me.chkIpc.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkIpc.LngId = CType(1771, Long)
        Me.chkIpc.Location = New System.Drawing.Point(10, 32)
        Me.chkIpc.Name = "chkIpc"
        Me.chkIpc.Size = New System.Drawing.Size(47, 17)
        Me.chkIpc.TabIndex = 17
        Me.chkIpc.Text = "IPC"
        Me.chkIpc.UseVisualStyleBackColor = True
        '
        'chkEcla
        '
        Me.chkEcla.AutoSize = True
        Me.chkEcla.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkEcla.ForeColor = System.Drawing.Color.DarkViolet
        Me.chkEcla.LngId = CType(0, Long)
        Me.chkEcla.Location = New System.Drawing.Point(120, 32)
        Me.chkEcla.Name = "chkEcla"
        Me.chkEcla.Size = New System.Drawing.Size(56, 17)
        Me.chkEcla.TabIndex = 18
        Me.chkEcla.Text = "ECLA"
        Me.chkEcla.UseVisualStyleBackColor = True
        '
        'chkCpc
        '
        Me.chkCpc.AutoSize = True
        Me.chkCpc.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkCpc.ForeColor = System.Drawing.Color.Blue
        Me.chkCpc.LngId = CType(7090, Long)
        Me.chkCpc.Location = New System.Drawing.Point(63, 32)
        Me.chkCpc.Name = "chkCpc"
        Me.chkCpc.Size = New System.Drawing.Size(51, 17)
        Me.chkCpc.TabIndex = 19
        Me.chkCpc.Text = "CPC"
        Me.chkCpc.UseVisualStyleBackColor = True
        '
        'FormSelectIPC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(808, 646)
        Me.Controls.Add(Me.chkCpc)
        Me.Controls.Add(Me.chkEcla)
        Me.Controls.Add(Me.chkIpc)
        Me.Controls.Add(Me.chkIco)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblStat)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.ipcTree)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnFind)
        Me.Controls.Add(Me.txtFind)
        Me.Controls.Add(Me.chkSmart)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimumSize = New System.Drawing.Size(824, 684)
        Me.Name = "FormSelectIPC"
        Me.RememberPosition = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnOk, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnClear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnFind, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnCancel As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents lblStat As LngSelect.LocalisedControls.Label
    Friend WithEvents btnOk As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents ipcTree As System.Windows.Forms.TreeView
    Friend WithEvents btnClear As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents btnFind As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents txtFind As System.Windows.Forms.TextBox
    Friend WithEvents chkSmart As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkIco As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkIpc As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkEcla As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkCpc As LngSelect.LocalisedControls.CheckBox
End Class
