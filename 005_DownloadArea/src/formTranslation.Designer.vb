<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTranslation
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTranslation))
        Me.TableLayoutMain = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutLng = New System.Windows.Forms.TableLayoutPanel()
        Me.lblLng = New LngSelect.LocalisedControls.Label()
        Me.cmbLng = New System.Windows.Forms.ComboBox()
        Me.TableLayoutSetting = New System.Windows.Forms.TableLayoutPanel()
        Me.chkDsc = New LngSelect.LocalisedControls.CheckBox()
        Me.chkClaim = New LngSelect.LocalisedControls.CheckBox()
        Me.chkAbst = New LngSelect.LocalisedControls.CheckBox()
        Me.chkTitle = New LngSelect.LocalisedControls.CheckBox()
        Me.TableLayoutButtons = New System.Windows.Forms.TableLayoutPanel()
        Me.btnCancel = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.btnOk = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.lblInfo = New LngSelect.LocalisedControls.Label()
        Me.TableLayoutMain.SuspendLayout()
        Me.TableLayoutLng.SuspendLayout()
        Me.TableLayoutSetting.SuspendLayout()
        Me.TableLayoutButtons.SuspendLayout()
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnOk, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutMain
        '
        Me.TableLayoutMain.ColumnCount = 1
        Me.TableLayoutMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutMain.Controls.Add(Me.TableLayoutLng, 0, 1)
        Me.TableLayoutMain.Controls.Add(Me.TableLayoutSetting, 0, 3)
        Me.TableLayoutMain.Controls.Add(Me.TableLayoutButtons, 0, 6)
        Me.TableLayoutMain.Controls.Add(Me.lblInfo, 0, 5)
        Me.TableLayoutMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutMain.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutMain.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutMain.Name = "TableLayoutMain"
        Me.TableLayoutMain.RowCount = 7
        Me.TableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.TableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.TableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.TableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutMain.Size = New System.Drawing.Size(292, 205)
        Me.TableLayoutMain.TabIndex = 0
        '
        'TableLayoutLng
        '
        Me.TableLayoutLng.ColumnCount = 2
        Me.TableLayoutLng.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutLng.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutLng.Controls.Add(Me.lblLng, 0, 0)
        Me.TableLayoutLng.Controls.Add(Me.cmbLng, 1, 0)
        Me.TableLayoutLng.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutLng.Location = New System.Drawing.Point(5, 10)
        Me.TableLayoutLng.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.TableLayoutLng.Name = "TableLayoutLng"
        Me.TableLayoutLng.RowCount = 1
        Me.TableLayoutLng.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutLng.Size = New System.Drawing.Size(282, 30)
        Me.TableLayoutLng.TabIndex = 0
        '
        'lblLng
        '
        Me.lblLng.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblLng.AutoSize = True
        Me.lblLng.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblLng.LngId = 58
        Me.lblLng.Location = New System.Drawing.Point(3, 8)
        Me.lblLng.Name = "lblLng"
        Me.lblLng.Size = New System.Drawing.Size(36, 13)
        Me.lblLng.TabIndex = 0
        Me.lblLng.Text = "Error"
        '
        'cmbLng
        '
        Me.cmbLng.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbLng.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLng.FormattingEnabled = True
        Me.cmbLng.Location = New System.Drawing.Point(83, 3)
        Me.cmbLng.Name = "cmbLng"
        Me.cmbLng.Size = New System.Drawing.Size(196, 21)
        Me.cmbLng.TabIndex = 1
        '
        'TableLayoutSetting
        '
        Me.TableLayoutSetting.ColumnCount = 2
        Me.TableLayoutSetting.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutSetting.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutSetting.Controls.Add(Me.chkDsc, 1, 1)
        Me.TableLayoutSetting.Controls.Add(Me.chkClaim, 0, 1)
        Me.TableLayoutSetting.Controls.Add(Me.chkAbst, 1, 0)
        Me.TableLayoutSetting.Controls.Add(Me.chkTitle, 0, 0)
        Me.TableLayoutSetting.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutSetting.Location = New System.Drawing.Point(5, 50)
        Me.TableLayoutSetting.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.TableLayoutSetting.Name = "TableLayoutSetting"
        Me.TableLayoutSetting.RowCount = 2
        Me.TableLayoutSetting.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutSetting.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutSetting.Size = New System.Drawing.Size(282, 60)
        Me.TableLayoutSetting.TabIndex = 1
        '
        'chkDsc
        '
        Me.chkDsc.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkDsc.AutoSize = True
        Me.chkDsc.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkDsc.LngId = 65
        Me.chkDsc.Location = New System.Drawing.Point(144, 36)
        Me.chkDsc.Name = "chkDsc"
        Me.chkDsc.Size = New System.Drawing.Size(55, 17)
        Me.chkDsc.TabIndex = 3
        Me.chkDsc.Text = "Error"
        Me.chkDsc.UseVisualStyleBackColor = True
        '
        'chkClaim
        '
        Me.chkClaim.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkClaim.AutoSize = True
        Me.chkClaim.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkClaim.LngId = 2137
        Me.chkClaim.Location = New System.Drawing.Point(3, 36)
        Me.chkClaim.Name = "chkClaim"
        Me.chkClaim.Size = New System.Drawing.Size(55, 17)
        Me.chkClaim.TabIndex = 2
        Me.chkClaim.Text = "Error"
        Me.chkClaim.UseVisualStyleBackColor = True
        '
        'chkAbst
        '
        Me.chkAbst.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkAbst.AutoSize = True
        Me.chkAbst.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkAbst.LngId = 81
        Me.chkAbst.Location = New System.Drawing.Point(144, 6)
        Me.chkAbst.Name = "chkAbst"
        Me.chkAbst.Size = New System.Drawing.Size(55, 17)
        Me.chkAbst.TabIndex = 1
        Me.chkAbst.Text = "Error"
        Me.chkAbst.UseVisualStyleBackColor = True
        '
        'chkTitle
        '
        Me.chkTitle.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkTitle.AutoSize = True
        Me.chkTitle.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkTitle.LngId = 73
        Me.chkTitle.Location = New System.Drawing.Point(3, 6)
        Me.chkTitle.Name = "chkTitle"
        Me.chkTitle.Size = New System.Drawing.Size(55, 17)
        Me.chkTitle.TabIndex = 0
        Me.chkTitle.Text = "Error"
        Me.chkTitle.UseVisualStyleBackColor = True
        '
        'TableLayoutButtons
        '
        Me.TableLayoutButtons.ColumnCount = 2
        Me.TableLayoutButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutButtons.Controls.Add(Me.btnCancel, 1, 0)
        Me.TableLayoutButtons.Controls.Add(Me.btnOk, 0, 0)
        Me.TableLayoutButtons.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutButtons.Location = New System.Drawing.Point(3, 173)
        Me.TableLayoutButtons.Name = "TableLayoutButtons"
        Me.TableLayoutButtons.RowCount = 1
        Me.TableLayoutButtons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutButtons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.TableLayoutButtons.Size = New System.Drawing.Size(286, 29)
        Me.TableLayoutButtons.TabIndex = 2
        '
        'btnCancel
        '
        Me.btnCancel.AllowDrag = False
        Me.btnCancel.AllowUncheck = True
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnCancel.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnCancel.ButtonText = ""
        Me.btnCancel.Checked = False
        Me.btnCancel.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCancel.DrawEdge = True
        Me.btnCancel.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnCancel.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.btnCancel.GlowEnabled = False
        Me.btnCancel.Image = Nothing
        Me.btnCancel.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.Right
        Me.btnCancel.LngId = 2361
        Me.btnCancel.Location = New System.Drawing.Point(146, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.PaintBorder = True
        Me.btnCancel.ShowFocus = True
        Me.btnCancel.Size = New System.Drawing.Size(137, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Error"
        Me.btnCancel.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.btnCancel.ToolTip = ""
        Me.btnCancel.UseFixedBackColor = False
        '
        'btnOk
        '
        Me.btnOk.AllowDrag = False
        Me.btnOk.AllowUncheck = True
        Me.btnOk.BackColor = System.Drawing.SystemColors.Control
        Me.btnOk.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnOk.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnOk.ButtonText = ""
        Me.btnOk.Checked = False
        Me.btnOk.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnOk.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnOk.DrawEdge = True
        Me.btnOk.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnOk.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnOk.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.btnOk.GlowEnabled = False
        Me.btnOk.Image = Nothing
        Me.btnOk.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.Right
        Me.btnOk.LngId = 122
        Me.btnOk.Location = New System.Drawing.Point(3, 3)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.PaintBorder = True
        Me.btnOk.ShowFocus = True
        Me.btnOk.Size = New System.Drawing.Size(137, 23)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = "Error"
        Me.btnOk.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.btnOk.ToolTip = ""
        Me.btnOk.UseFixedBackColor = False
        '
        'lblInfo
        '
        Me.lblInfo.AutoSize = True
        Me.lblInfo.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblInfo.LngId = 2858
        Me.lblInfo.Location = New System.Drawing.Point(3, 120)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(36, 13)
        Me.lblInfo.TabIndex = 3
        Me.lblInfo.Text = "Error"
        '
        'FormTranslation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 205)
        Me.Controls.Add(Me.TableLayoutMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormTranslation"
        Me.Text = "Machine-Translation"
        Me.TableLayoutMain.ResumeLayout(False)
        Me.TableLayoutMain.PerformLayout()
        Me.TableLayoutLng.ResumeLayout(False)
        Me.TableLayoutLng.PerformLayout()
        Me.TableLayoutSetting.ResumeLayout(False)
        Me.TableLayoutSetting.PerformLayout()
        Me.TableLayoutButtons.ResumeLayout(False)
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnOk, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutMain As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutLng As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblLng As LngSelect.LocalisedControls.Label
    Friend WithEvents TableLayoutSetting As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents chkDsc As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkClaim As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkAbst As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkTitle As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents TableLayoutButtons As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnCancel As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents btnOk As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents cmbLng As System.Windows.Forms.ComboBox
    Friend WithEvents lblInfo As LngSelect.LocalisedControls.Label
End Class
