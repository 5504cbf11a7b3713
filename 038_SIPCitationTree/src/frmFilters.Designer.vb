<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFilters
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFilters))
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.chkCCFilter = New LngSelect.LocalisedControls.CheckBox()
        Me.chkStatusFilter = New LngSelect.LocalisedControls.CheckBox()
        Me.chkYearFilter = New LngSelect.LocalisedControls.CheckBox()
        Me.chkSelectAllCc = New LngSelect.LocalisedControls.CheckBox()
        Me.lstCC = New Global.Common.Controls.SipExtendedView()
        Me.CC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.land = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.disable = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.chkUnread = New LngSelect.LocalisedControls.CheckBox()
        Me.chkNotRel = New LngSelect.LocalisedControls.CheckBox()
        Me.chkRead = New LngSelect.LocalisedControls.CheckBox()
        Me.comboEnd = New System.Windows.Forms.ComboBox()
        Me.comboStart = New System.Windows.Forms.ComboBox()
        Me.cmdOk = New LngSelect.LocalisedControls.Button()
        Me.lblFrom = New LngSelect.LocalisedControls.Label()
        Me.lblto = New LngSelect.LocalisedControls.Label()
        Me.chkRs = New LngSelect.LocalisedControls.CheckBox()
        Me.chkNotSpecified = New LngSelect.LocalisedControls.CheckBox()
        Me.chkGranted = New LngSelect.LocalisedControls.CheckBox()
        Me.chkDead = New LngSelect.LocalisedControls.CheckBox()
        Me.chkUtility = New LngSelect.LocalisedControls.CheckBox()
        Me.chkPublished = New LngSelect.LocalisedControls.CheckBox()
        Me.lstAss = New Global.Common.Controls.SipExtendedView()
        Me.chkAssFilter = New LngSelect.LocalisedControls.CheckBox()
        Me.txtSearchCc = New Global.Common.Controls.SmartTextBox()
        Me.cmdSearchCc = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.cmdSearchAss = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.txtSearchAss = New Global.Common.Controls.SmartTextBox()
        Me.chkSelectAllAss = New LngSelect.LocalisedControls.CheckBox()
        CType(Me.lstCC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lstAss, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdSearchCc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdSearchAss, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkCCFilter
        '
        Me.chkCCFilter.AutoSize = True
        Me.chkCCFilter.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkCCFilter.LngId = 1546
        Me.chkCCFilter.Location = New System.Drawing.Point(12, 12)
        Me.chkCCFilter.Name = "chkCCFilter"
        Me.chkCCFilter.Size = New System.Drawing.Size(91, 17)
        Me.chkCCFilter.TabIndex = 0
        Me.chkCCFilter.Text = "Länderfilter"
        Me.chkCCFilter.UseVisualStyleBackColor = True
        '
        'chkStatusFilter
        '
        Me.chkStatusFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkStatusFilter.AutoSize = True
        Me.chkStatusFilter.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkStatusFilter.LngId = 2618
        Me.chkStatusFilter.Location = New System.Drawing.Point(15, 334)
        Me.chkStatusFilter.Name = "chkStatusFilter"
        Me.chkStatusFilter.Size = New System.Drawing.Size(88, 17)
        Me.chkStatusFilter.TabIndex = 1
        Me.chkStatusFilter.Text = "Statusfilter"
        Me.chkStatusFilter.UseVisualStyleBackColor = True
        '
        'chkYearFilter
        '
        Me.chkYearFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkYearFilter.AutoSize = True
        Me.chkYearFilter.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkYearFilter.LngId = 2617
        Me.chkYearFilter.Location = New System.Drawing.Point(15, 441)
        Me.chkYearFilter.Name = "chkYearFilter"
        Me.chkYearFilter.Size = New System.Drawing.Size(89, 17)
        Me.chkYearFilter.TabIndex = 2
        Me.chkYearFilter.Text = "Jahresfilter"
        Me.chkYearFilter.UseVisualStyleBackColor = True
        '
        'chkSelectAllCc
        '
        Me.chkSelectAllCc.AutoSize = True
        Me.chkSelectAllCc.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkSelectAllCc.LngId = 255
        Me.chkSelectAllCc.Location = New System.Drawing.Point(15, 44)
        Me.chkSelectAllCc.Name = "chkSelectAllCc"
        Me.chkSelectAllCc.Size = New System.Drawing.Size(111, 17)
        Me.chkSelectAllCc.TabIndex = 6
        Me.chkSelectAllCc.Text = "Alle auswählen"
        Me.chkSelectAllCc.UseVisualStyleBackColor = True
        '
        'lstCC
        '
        Me.lstCC.AllowUserToAddRows = False
        Me.lstCC.AllowUserToDeleteRows = False
        Me.lstCC.AllowUserToResizeRows = False
        Me.lstCC.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstCC.AutoResizeCols = True
        Me.lstCC.BackgroundColor = System.Drawing.Color.White
        Me.lstCC.BorderColor = System.Drawing.Color.Gray
        Me.lstCC.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lstCC.ColorGradientSelection = True
        Me.lstCC.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.lstCC.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CC, Me.land, Me.disable})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.lstCC.DefaultCellStyle = DataGridViewCellStyle1
        Me.lstCC.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.lstCC.GridColor = System.Drawing.Color.White
        Me.lstCC.Location = New System.Drawing.Point(15, 70)
        Me.lstCC.Name = "lstCC"
        Me.lstCC.ResizeColumn = -1
        Me.lstCC.RowHeadersVisible = False
        Me.lstCC.RowHeight = 22
        Me.lstCC.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.lstCC.ScrollPosition = 0
        Me.lstCC.SelectedKeys = CType(resources.GetObject("lstCC.SelectedKeys"), System.Collections.ArrayList)
        Me.lstCC.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.lstCC.ShowSubText = False
        Me.lstCC.Size = New System.Drawing.Size(301, 254)
        Me.lstCC.SubTextEndColumn = 0
        Me.lstCC.SubTextHeight = 0
        Me.lstCC.SubTextMultiline = False
        Me.lstCC.SubTextPositionY = 0
        Me.lstCC.SubTextStartColumn = 0
        Me.lstCC.TabIndex = 5
        Me.lstCC.VariantRowMarking = False
        '
        'CC
        '
        Me.CC.HeaderText = "CC"
        Me.CC.Name = "CC"
        Me.CC.Width = 35
        '
        'land
        '
        Me.land.HeaderText = "1544"
        Me.land.Name = "land"
        Me.land.Width = 180
        '
        'disable
        '
        Me.disable.HeaderText = "332"
        Me.disable.Name = "disable"
        Me.disable.Width = 66
        '
        'chkUnread
        '
        Me.chkUnread.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkUnread.AutoSize = True
        Me.chkUnread.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkUnread.LngId = 2415
        Me.chkUnread.Location = New System.Drawing.Point(25, 404)
        Me.chkUnread.Name = "chkUnread"
        Me.chkUnread.Size = New System.Drawing.Size(85, 17)
        Me.chkUnread.TabIndex = 11
        Me.chkUnread.Text = "Ungelesen"
        Me.chkUnread.UseVisualStyleBackColor = True
        '
        'chkNotRel
        '
        Me.chkNotRel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkNotRel.AutoSize = True
        Me.chkNotRel.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkNotRel.LngId = 133
        Me.chkNotRel.Location = New System.Drawing.Point(25, 381)
        Me.chkNotRel.Name = "chkNotRel"
        Me.chkNotRel.Size = New System.Drawing.Size(105, 17)
        Me.chkNotRel.TabIndex = 10
        Me.chkNotRel.Text = "Nicht relevant"
        Me.chkNotRel.UseVisualStyleBackColor = True
        '
        'chkRead
        '
        Me.chkRead.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkRead.AutoSize = True
        Me.chkRead.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkRead.LngId = 2414
        Me.chkRead.Location = New System.Drawing.Point(25, 358)
        Me.chkRead.Name = "chkRead"
        Me.chkRead.Size = New System.Drawing.Size(72, 17)
        Me.chkRead.TabIndex = 9
        Me.chkRead.Text = "Gelesen"
        Me.chkRead.UseVisualStyleBackColor = True
        '
        'comboEnd
        '
        Me.comboEnd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.comboEnd.FormattingEnabled = True
        Me.comboEnd.Location = New System.Drawing.Point(201, 470)
        Me.comboEnd.Name = "comboEnd"
        Me.comboEnd.Size = New System.Drawing.Size(75, 21)
        Me.comboEnd.TabIndex = 13
        '
        'comboStart
        '
        Me.comboStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.comboStart.FormattingEnabled = True
        Me.comboStart.Location = New System.Drawing.Point(94, 470)
        Me.comboStart.Name = "comboStart"
        Me.comboStart.Size = New System.Drawing.Size(75, 21)
        Me.comboStart.TabIndex = 12
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdOk.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cmdOk.LngId = 0
        Me.cmdOk.Location = New System.Drawing.Point(308, 518)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(75, 23)
        Me.cmdOk.TabIndex = 14
        Me.cmdOk.Text = "OK"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'lblFrom
        '
        Me.lblFrom.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblFrom.AutoSize = True
        Me.lblFrom.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblFrom.LngId = 726
        Me.lblFrom.Location = New System.Drawing.Point(9, 473)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(79, 13)
        Me.lblFrom.TabIndex = 15
        Me.lblFrom.Text = " Patente von"
        '
        'lblto
        '
        Me.lblto.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblto.AutoSize = True
        Me.lblto.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblto.LngId = 245
        Me.lblto.Location = New System.Drawing.Point(175, 474)
        Me.lblto.Name = "lblto"
        Me.lblto.Size = New System.Drawing.Size(23, 13)
        Me.lblto.TabIndex = 16
        Me.lblto.Text = "bis"
        '
        'chkRs
        '
        Me.chkRs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkRs.AutoSize = True
        Me.chkRs.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkRs.LngId = 72
        Me.chkRs.Location = New System.Drawing.Point(357, 335)
        Me.chkRs.Name = "chkRs"
        Me.chkRs.Size = New System.Drawing.Size(95, 17)
        Me.chkRs.TabIndex = 17
        Me.chkRs.Text = "Rechtsstand"
        Me.chkRs.UseVisualStyleBackColor = True
        '
        'chkNotSpecified
        '
        Me.chkNotSpecified.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkNotSpecified.AutoSize = True
        Me.chkNotSpecified.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkNotSpecified.LngId = 695
        Me.chkNotSpecified.Location = New System.Drawing.Point(369, 358)
        Me.chkNotSpecified.Name = "chkNotSpecified"
        Me.chkNotSpecified.Size = New System.Drawing.Size(118, 17)
        Me.chkNotSpecified.TabIndex = 18
        Me.chkNotSpecified.Text = "nicht spezifiziert"
        Me.chkNotSpecified.UseVisualStyleBackColor = True
        '
        'chkGranted
        '
        Me.chkGranted.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkGranted.AutoSize = True
        Me.chkGranted.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkGranted.LngId = 696
        Me.chkGranted.Location = New System.Drawing.Point(369, 381)
        Me.chkGranted.Name = "chkGranted"
        Me.chkGranted.Size = New System.Drawing.Size(59, 17)
        Me.chkGranted.TabIndex = 19
        Me.chkGranted.Text = "erteilt"
        Me.chkGranted.UseVisualStyleBackColor = True
        '
        'chkDead
        '
        Me.chkDead.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkDead.AutoSize = True
        Me.chkDead.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkDead.LngId = 697
        Me.chkDead.Location = New System.Drawing.Point(512, 381)
        Me.chkDead.Name = "chkDead"
        Me.chkDead.Size = New System.Drawing.Size(41, 17)
        Me.chkDead.TabIndex = 20
        Me.chkDead.Text = "tot"
        Me.chkDead.UseVisualStyleBackColor = True
        '
        'chkUtility
        '
        Me.chkUtility.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkUtility.AutoSize = True
        Me.chkUtility.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkUtility.LngId = 698
        Me.chkUtility.Location = New System.Drawing.Point(369, 404)
        Me.chkUtility.Name = "chkUtility"
        Me.chkUtility.Size = New System.Drawing.Size(127, 17)
        Me.chkUtility.TabIndex = 21
        Me.chkUtility.Text = "Gebrauchsmuster"
        Me.chkUtility.UseVisualStyleBackColor = True
        '
        'chkPublished
        '
        Me.chkPublished.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkPublished.AutoSize = True
        Me.chkPublished.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkPublished.LngId = 77
        Me.chkPublished.Location = New System.Drawing.Point(512, 358)
        Me.chkPublished.Name = "chkPublished"
        Me.chkPublished.Size = New System.Drawing.Size(101, 17)
        Me.chkPublished.TabIndex = 22
        Me.chkPublished.Text = "veröffentlicht"
        Me.chkPublished.UseVisualStyleBackColor = True
        '
        'lstAss
        '
        Me.lstAss.AllowUserToAddRows = False
        Me.lstAss.AllowUserToDeleteRows = False
        Me.lstAss.AllowUserToResizeRows = False
        Me.lstAss.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstAss.AutoResizeCols = True
        Me.lstAss.BackgroundColor = System.Drawing.Color.White
        Me.lstAss.BorderColor = System.Drawing.Color.Gray
        Me.lstAss.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lstAss.ColorGradientSelection = True
        Me.lstAss.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.lstAss.DefaultCellStyle = DataGridViewCellStyle2
        Me.lstAss.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.lstAss.GridColor = System.Drawing.Color.White
        Me.lstAss.Location = New System.Drawing.Point(357, 70)
        Me.lstAss.Name = "lstAss"
        Me.lstAss.ResizeColumn = -1
        Me.lstAss.RowHeadersVisible = False
        Me.lstAss.RowHeight = 20
        Me.lstAss.ScrollPosition = 0
        Me.lstAss.SelectedKeys = CType(resources.GetObject("lstAss.SelectedKeys"), System.Collections.ArrayList)
        Me.lstAss.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.lstAss.ShowSubText = False
        Me.lstAss.Size = New System.Drawing.Size(301, 254)
        Me.lstAss.SubTextEndColumn = 0
        Me.lstAss.SubTextHeight = 0
        Me.lstAss.SubTextMultiline = False
        Me.lstAss.SubTextPositionY = 0
        Me.lstAss.SubTextStartColumn = 0
        Me.lstAss.TabIndex = 23
        Me.lstAss.VariantRowMarking = False
        '
        'chkAssFilter
        '
        Me.chkAssFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkAssFilter.AutoSize = True
        Me.chkAssFilter.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkAssFilter.LngId = 2808
        Me.chkAssFilter.Location = New System.Drawing.Point(437, 12)
        Me.chkAssFilter.Name = "chkAssFilter"
        Me.chkAssFilter.Size = New System.Drawing.Size(15, 14)
        Me.chkAssFilter.TabIndex = 24
        Me.chkAssFilter.UseVisualStyleBackColor = True
        '
        'txtSearchCc
        '
        Me.txtSearchCc.AutomatikScrollManagment = True
        Me.txtSearchCc.AutoUpdateLinks = True
        Me.txtSearchCc.BackColor = System.Drawing.SystemColors.Window
        Me.txtSearchCc.BorderColor = System.Drawing.Color.Gray
        Me.txtSearchCc.DetectUrls = True
        Me.txtSearchCc.DrawBorder = True
        Me.txtSearchCc.HideSelection = False
        Me.txtSearchCc.Location = New System.Drawing.Point(129, 41)
        Me.txtSearchCc.Multiline = True
        Me.txtSearchCc.Name = "txtSearchCc"
        Me.txtSearchCc.ReadOnly = False
        Me.txtSearchCc.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fnil\fcharset0 Microsoft Sa" & _
            "ns Serif;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\viewkind4\uc1\pard\f0\fs17\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.txtSearchCc.ScrollBars = CType(2, Global.Common.Controls.SipFlatTextBox.SipScrollBars)
        Me.txtSearchCc.ScrollPosition = 0
        Me.txtSearchCc.SelectedRtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031\uc1 }" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.txtSearchCc.SelectedText = ""
        Me.txtSearchCc.SelectionBackColor = System.Drawing.Color.White
        Me.txtSearchCc.SelectionColor = System.Drawing.Color.Black
        Me.txtSearchCc.SelectionFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSearchCc.SelectionLength = 0
        Me.txtSearchCc.SelectionStart = 0
        Me.txtSearchCc.SimpleSearchEnabled = False
        Me.txtSearchCc.Size = New System.Drawing.Size(103, 23)
        Me.txtSearchCc.TabIndex = 25
        Me.txtSearchCc.TextBoxWhiteBorder = CType(3, Long)
        '
        'cmdSearchCc
        '
        Me.cmdSearchCc.AllowDrag = False
        Me.cmdSearchCc.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSearchCc.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.cmdSearchCc.ButtonStyle = CType(1024, Global.Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.cmdSearchCc.ButtonText = "113"
        Me.cmdSearchCc.Checked = False
        Me.cmdSearchCc.ColorStyle = CType(1, Global.Common.Controls.Constants.Colors.ColorStyle)
        Me.cmdSearchCc.DrawEdge = True
        Me.cmdSearchCc.FixedBackColor = System.Drawing.SystemColors.Control
        Me.cmdSearchCc.FixedMStat = CType(0, Global.Common.Controls.Constants.MouseState)
        Me.cmdSearchCc.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.cmdSearchCc.GlowEnabled = False
        Me.cmdSearchCc.Image = Nothing
        Me.cmdSearchCc.ImageAlign = CType(2, Global.Common.Controls.SipSimpleButton.SipButtonImageAlign)
        Me.cmdSearchCc.LngId = 113
        Me.cmdSearchCc.Location = New System.Drawing.Point(238, 41)
        Me.cmdSearchCc.Name = "cmdSearchCc"
        Me.cmdSearchCc.PaintBorder = True
        Me.cmdSearchCc.ShowFocus = True
        Me.cmdSearchCc.Size = New System.Drawing.Size(78, 23)
        Me.cmdSearchCc.TabIndex = 26
        Me.cmdSearchCc.Text = "Suchen"
        Me.cmdSearchCc.TextAlign = CType(1, Global.Common.Controls.SipSimpleButton.SipButtonTextAlign)
        Me.cmdSearchCc.ToolTip = ""
        Me.cmdSearchCc.UseFixedBackColor = False
        '
        'cmdSearchAss
        '
        Me.cmdSearchAss.AllowDrag = False
        Me.cmdSearchAss.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSearchAss.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSearchAss.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.cmdSearchAss.ButtonStyle = CType(1024, Global.Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.cmdSearchAss.ButtonText = "113"
        Me.cmdSearchAss.Checked = False
        Me.cmdSearchAss.ColorStyle = CType(1, Global.Common.Controls.Constants.Colors.ColorStyle)
        Me.cmdSearchAss.DrawEdge = True
        Me.cmdSearchAss.FixedBackColor = System.Drawing.SystemColors.Control
        Me.cmdSearchAss.FixedMStat = CType(0, Global.Common.Controls.Constants.MouseState)
        Me.cmdSearchAss.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.cmdSearchAss.GlowEnabled = False
        Me.cmdSearchAss.Image = Nothing
        Me.cmdSearchAss.ImageAlign = CType(2, Global.Common.Controls.SipSimpleButton.SipButtonImageAlign)
        Me.cmdSearchAss.LngId = 113
        Me.cmdSearchAss.Location = New System.Drawing.Point(580, 41)
        Me.cmdSearchAss.Name = "cmdSearchAss"
        Me.cmdSearchAss.PaintBorder = True
        Me.cmdSearchAss.ShowFocus = True
        Me.cmdSearchAss.Size = New System.Drawing.Size(78, 23)
        Me.cmdSearchAss.TabIndex = 28
        Me.cmdSearchAss.Text = "Suchen"
        Me.cmdSearchAss.TextAlign = CType(1, Global.Common.Controls.SipSimpleButton.SipButtonTextAlign)
        Me.cmdSearchAss.ToolTip = ""
        Me.cmdSearchAss.UseFixedBackColor = False
        '
        'txtSearchAss
        '
        Me.txtSearchAss.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearchAss.AutomatikScrollManagment = True
        Me.txtSearchAss.AutoUpdateLinks = True
        Me.txtSearchAss.BackColor = System.Drawing.SystemColors.Window
        Me.txtSearchAss.BorderColor = System.Drawing.Color.Gray
        Me.txtSearchAss.DetectUrls = True
        Me.txtSearchAss.DrawBorder = True
        Me.txtSearchAss.HideSelection = False
        Me.txtSearchAss.Location = New System.Drawing.Point(471, 41)
        Me.txtSearchAss.Multiline = True
        Me.txtSearchAss.Name = "txtSearchAss"
        Me.txtSearchAss.ReadOnly = False
        Me.txtSearchAss.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fnil\fcharset0 Microsoft Sa" & _
            "ns Serif;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\viewkind4\uc1\pard\f0\fs17\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.txtSearchAss.ScrollBars = CType(2, Global.Common.Controls.SipFlatTextBox.SipScrollBars)
        Me.txtSearchAss.ScrollPosition = 0
        Me.txtSearchAss.SelectedRtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031\uc1 }" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.txtSearchAss.SelectedText = ""
        Me.txtSearchAss.SelectionBackColor = System.Drawing.Color.White
        Me.txtSearchAss.SelectionColor = System.Drawing.Color.Black
        Me.txtSearchAss.SelectionFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSearchAss.SelectionLength = 0
        Me.txtSearchAss.SelectionStart = 0
        Me.txtSearchAss.SimpleSearchEnabled = False
        Me.txtSearchAss.Size = New System.Drawing.Size(103, 23)
        Me.txtSearchAss.TabIndex = 27
        Me.txtSearchAss.TextBoxWhiteBorder = CType(3, Long)
        '
        'chkSelectAllAss
        '
        Me.chkSelectAllAss.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkSelectAllAss.AutoSize = True
        Me.chkSelectAllAss.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkSelectAllAss.LngId = 255
        Me.chkSelectAllAss.Location = New System.Drawing.Point(354, 44)
        Me.chkSelectAllAss.Name = "chkSelectAllAss"
        Me.chkSelectAllAss.Size = New System.Drawing.Size(111, 17)
        Me.chkSelectAllAss.TabIndex = 29
        Me.chkSelectAllAss.Text = "Alle auswählen"
        Me.chkSelectAllAss.UseVisualStyleBackColor = True
        '
        'frmFilters
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(675, 554)
        Me.Controls.Add(Me.chkSelectAllAss)
        Me.Controls.Add(Me.cmdSearchAss)
        Me.Controls.Add(Me.txtSearchAss)
        Me.Controls.Add(Me.cmdSearchCc)
        Me.Controls.Add(Me.txtSearchCc)
        Me.Controls.Add(Me.chkAssFilter)
        Me.Controls.Add(Me.lstAss)
        Me.Controls.Add(Me.chkPublished)
        Me.Controls.Add(Me.chkUtility)
        Me.Controls.Add(Me.chkDead)
        Me.Controls.Add(Me.chkGranted)
        Me.Controls.Add(Me.chkNotSpecified)
        Me.Controls.Add(Me.chkRs)
        Me.Controls.Add(Me.lblto)
        Me.Controls.Add(Me.lblFrom)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.comboEnd)
        Me.Controls.Add(Me.comboStart)
        Me.Controls.Add(Me.chkUnread)
        Me.Controls.Add(Me.chkNotRel)
        Me.Controls.Add(Me.chkRead)
        Me.Controls.Add(Me.chkSelectAllCc)
        Me.Controls.Add(Me.lstCC)
        Me.Controls.Add(Me.chkYearFilter)
        Me.Controls.Add(Me.chkStatusFilter)
        Me.Controls.Add(Me.chkCCFilter)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(691, 592)
        Me.Name = "frmFilters"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Filter"
        CType(Me.lstCC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lstAss, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdSearchCc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdSearchAss, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkCCFilter As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkStatusFilter As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkYearFilter As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkSelectAllCc As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents lstCC As Global.Common.Controls.SipExtendedView
    Friend WithEvents chkUnread As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkNotRel As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkRead As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents comboEnd As System.Windows.Forms.ComboBox
    Friend WithEvents comboStart As System.Windows.Forms.ComboBox
    Friend WithEvents cmdOk As LngSelect.LocalisedControls.Button
    Friend WithEvents lblFrom As LngSelect.LocalisedControls.Label
    Friend WithEvents lblto As LngSelect.LocalisedControls.Label
    Friend WithEvents chkRs As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkNotSpecified As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkGranted As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkDead As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkUtility As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkPublished As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents CC As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents land As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents disable As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents lstAss As Global.Common.Controls.SipExtendedView
    Friend WithEvents chkAssFilter As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents txtSearchCc As Global.Common.Controls.SmartTextBox
    Friend WithEvents cmdSearchCc As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents cmdSearchAss As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents txtSearchAss As Global.Common.Controls.SmartTextBox
    Friend WithEvents chkSelectAllAss As LngSelect.LocalisedControls.CheckBox
End Class
