<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormOpenSaveSearch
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
        Me.components = New System.ComponentModel.Container()
        Dim dataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim dataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormOpenSaveSearch))
        Me.ctrlLocBox = New Common.Controls.SipDropDownButton()
        Me.btnRename = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.btnRemove = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.img = New System.Windows.Forms.ImageList(Me.components)
        Me.lblLoc = New LngSelect.LocalisedControls.Label()
        Me.btnCancel = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.colCrTme = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnOk = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.colNme = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLMod = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colIco = New System.Windows.Forms.DataGridViewImageColumn()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.lModUsr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPms = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ctrlSearchList = New Common.Controls.SipExtendedView()
        Me.colOwner = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ctrlFileList = New Common.Controls.SipFolderView()
        Me.btnPublish = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.btnExecute = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pnlSep = New System.Windows.Forms.Panel()
        Me.pnlLocation = New System.Windows.Forms.Panel()
        CType(Me.ctrlLocBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnRename, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnRemove, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnOk, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctrlSearchList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctrlFileList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnPublish, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnExecute, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.pnlLocation.SuspendLayout()
        Me.SuspendLayout()
        '
        'ctrlLocBox
        '
        Me.ctrlLocBox.AllowDrag = False
        Me.ctrlLocBox.BackColor = System.Drawing.Color.Transparent
        Me.ctrlLocBox.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.ctrlLocBox.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.ctrlLocBox.ButtonText = ""
        Me.ctrlLocBox.Checked = False
        Me.ctrlLocBox.CheckStyle = Common.Controls.SipContextMenu.CheckType.Radio
        Me.ctrlLocBox.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.Blue
        Me.ctrlLocBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrlLocBox.DrawEdge = True
        Me.ctrlLocBox.DropDownStyle = Common.Controls.SipDropDownButton.SipDropDownButtonStyle.DropDownButton
        Me.ctrlLocBox.FixedBackColor = System.Drawing.Color.Transparent
        Me.ctrlLocBox.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.ctrlLocBox.FixedText = False
        Me.ctrlLocBox.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctrlLocBox.GlowEnabled = False
        Me.ctrlLocBox.Image = Nothing
        Me.ctrlLocBox.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.Left
        Me.ctrlLocBox.ItemHeight = 20
        Me.ctrlLocBox.Location = New System.Drawing.Point(81, 0)
        Me.ctrlLocBox.MinimumSize = New System.Drawing.Size(23, 20)
        Me.ctrlLocBox.Name = "ctrlLocBox"
        Me.ctrlLocBox.PaintBorder = True
        Me.ctrlLocBox.SelectedItem = ""
        Me.ctrlLocBox.SelectedKey = ""
        Me.ctrlLocBox.ShowArrow = True
        Me.ctrlLocBox.ShowCheck = False
        Me.ctrlLocBox.ShowFocus = True
        Me.ctrlLocBox.ShowImage = True
        Me.ctrlLocBox.Size = New System.Drawing.Size(631, 22)
        Me.ctrlLocBox.TabIndex = 16
        Me.ctrlLocBox.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.Left
        Me.ctrlLocBox.ToolTip = ""
        Me.ctrlLocBox.UseFixedBackColor = False
        '
        'btnRename
        '
        Me.btnRename.AllowDrag = False
        Me.btnRename.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRename.BackColor = System.Drawing.Color.Transparent
        Me.btnRename.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnRename.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnRename.ButtonText = "1164"
        Me.btnRename.Checked = False
        Me.btnRename.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.Blue
        Me.btnRename.DrawEdge = True
        Me.btnRename.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnRename.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.btnRename.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRename.GlowEnabled = False
        Me.btnRename.Image = Nothing
        Me.btnRename.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.Left
        Me.btnRename.Location = New System.Drawing.Point(112, 378)
        Me.btnRename.Name = "btnRename"
        Me.btnRename.PaintBorder = True
        Me.btnRename.ShowFocus = True
        Me.btnRename.Size = New System.Drawing.Size(113, 23)
        Me.btnRename.TabIndex = 15
        Me.btnRename.LngId = 1164
        Me.btnRename.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.Left
        Me.btnRename.ToolTip = ""
        Me.btnRename.UseFixedBackColor = False
        '
        'btnRemove
        '
        Me.btnRemove.AllowDrag = False
        Me.btnRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRemove.BackColor = System.Drawing.Color.Transparent
        Me.btnRemove.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnRemove.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnRemove.ButtonText = "2141"
        Me.btnRemove.Checked = False
        Me.btnRemove.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.Blue
        Me.btnRemove.DrawEdge = True
        Me.btnRemove.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnRemove.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.btnRemove.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemove.GlowEnabled = False
        Me.btnRemove.Image = Nothing
        Me.btnRemove.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.Left
        Me.btnRemove.Location = New System.Drawing.Point(17, 378)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.PaintBorder = True
        Me.btnRemove.ShowFocus = True
        Me.btnRemove.Size = New System.Drawing.Size(87, 23)
        Me.btnRemove.TabIndex = 14
        Me.btnRemove.LngId = 2141
        Me.btnRemove.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.Left
        Me.btnRemove.ToolTip = ""
        Me.btnRemove.UseFixedBackColor = False
        '
        'img
        '
        Me.img.ImageStream = CType(resources.GetObject("img.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.img.TransparentColor = System.Drawing.Color.Transparent
        Me.img.Images.SetKeyName(0, "pc.png")
        Me.img.Images.SetKeyName(1, "network.png")
        Me.img.Images.SetKeyName(2, "pc_network.png")
        Me.img.Images.SetKeyName(3, "SipSearch.png")
        '
        'lblLoc
        '
        Me.lblLoc.BackColor = System.Drawing.Color.Transparent
        Me.lblLoc.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblLoc.Location = New System.Drawing.Point(0, 0)
        Me.lblLoc.Name = "lblLoc"
        Me.lblLoc.Size = New System.Drawing.Size(81, 22)
        Me.lblLoc.TabIndex = 13
        Me.lblLoc.Text = "Location:"
        Me.lblLoc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnCancel
        '
        Me.btnCancel.AllowDrag = False
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnCancel.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnCancel.ButtonText = "1999"
        Me.btnCancel.Checked = False
        Me.btnCancel.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.Blue
        Me.btnCancel.DrawEdge = True
        Me.btnCancel.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnCancel.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.btnCancel.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.GlowEnabled = False
        Me.btnCancel.Image = Nothing
        Me.btnCancel.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.Left
        Me.btnCancel.Location = New System.Drawing.Point(642, 378)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.PaintBorder = True
        Me.btnCancel.ShowFocus = True
        Me.btnCancel.Size = New System.Drawing.Size(87, 23)
        Me.btnCancel.TabIndex = 12
        Me.btnCancel.LngId = 1999
        Me.btnCancel.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.Left
        Me.btnCancel.ToolTip = ""
        Me.btnCancel.UseFixedBackColor = False
        '
        'colCrTme
        '
        Me.colCrTme.Name = "colCrTme"
        Me.colCrTme.Width = 150
        '
        'btnOk
        '
        Me.btnOk.AllowDrag = False
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.BackColor = System.Drawing.Color.Transparent
        Me.btnOk.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnOk.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnOk.ButtonText = "13"
        Me.btnOk.Checked = False
        Me.btnOk.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.Blue
        Me.btnOk.DrawEdge = True
        Me.btnOk.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnOk.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.btnOk.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOk.GlowEnabled = False
        Me.btnOk.Image = Nothing
        Me.btnOk.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.Left
        Me.btnOk.Location = New System.Drawing.Point(533, 378)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.PaintBorder = True
        Me.btnOk.ShowFocus = True
        Me.btnOk.Size = New System.Drawing.Size(87, 23)
        Me.btnOk.TabIndex = 11
        Me.btnOk.LngId = 13
        Me.btnOk.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.Left
        Me.btnOk.ToolTip = ""
        Me.btnOk.UseFixedBackColor = False
        '
        'colNme
        '
        Me.colNme.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colNme.HeaderText = "Name"
        Me.colNme.Name = "colNme"
        '
        'colLMod
        '
        Me.colLMod.Name = "colLMod"
        Me.colLMod.Width = 150
        '
        'colIco
        '
        Me.colIco.HeaderText = ""
        Me.colIco.Name = "colIco"
        Me.colIco.Width = 21
        '
        'txtName
        '
        Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtName.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.txtName.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.txtName.Location = New System.Drawing.Point(17, 351)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(711, 21)
        Me.txtName.TabIndex = 10
        Me.txtName.WordWrap = False
        '
        'lModUsr
        '
        Me.lModUsr.Name = "lModUsr"
        Me.lModUsr.Width = 60
        '
        'colPms
        '
        Me.colPms.Name = "colPms"
        Me.colPms.Width = 60
        '
        'ctrlSearchList
        '
        Me.ctrlSearchList.AllowUserToAddRows = False
        Me.ctrlSearchList.AllowUserToDeleteRows = False
        Me.ctrlSearchList.AllowUserToResizeRows = False
        Me.ctrlSearchList.AutoResizeCols = True
        Me.ctrlSearchList.BackgroundColor = System.Drawing.Color.White
        Me.ctrlSearchList.BorderColor = System.Drawing.Color.Gray
        Me.ctrlSearchList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ctrlSearchList.ColorGradientSelection = True
        Me.ctrlSearchList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ctrlSearchList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colIco, Me.colNme, Me.colCrTme, Me.colLMod, Me.lModUsr, Me.colOwner, Me.colPms})
        dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        dataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        dataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
        dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ctrlSearchList.DefaultCellStyle = dataGridViewCellStyle1
        Me.ctrlSearchList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrlSearchList.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ctrlSearchList.GridColor = System.Drawing.Color.White
        Me.ctrlSearchList.Location = New System.Drawing.Point(0, 32)
        Me.ctrlSearchList.MultiSelect = False
        Me.ctrlSearchList.Name = "ctrlSearchList"
        Me.ctrlSearchList.ResizeColumn = 1
        Me.ctrlSearchList.RowHeadersVisible = False
        Me.ctrlSearchList.RowHeadersWidth = 20
        Me.ctrlSearchList.RowHeight = 20
        Me.ctrlSearchList.ScrollPosition = 0
        Me.ctrlSearchList.SelectedKeys = CType(resources.GetObject("ctrlSearchList.SelectedKeys"), System.Collections.ArrayList)
        Me.ctrlSearchList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ctrlSearchList.ShowSubText = False
        Me.ctrlSearchList.Size = New System.Drawing.Size(712, 302)
        Me.ctrlSearchList.SubTextEndColumn = 0
        Me.ctrlSearchList.SubTextHeight = 0
        Me.ctrlSearchList.SubTextMultiline = False
        Me.ctrlSearchList.SubTextPositionY = 0
        Me.ctrlSearchList.SubTextStartColumn = 0
        Me.ctrlSearchList.TabIndex = 9
        Me.ctrlSearchList.VariantRowMarking = False
        '
        'colOwner
        '
        Me.colOwner.Name = "colOwner"
        Me.colOwner.Width = 60
        '
        'ctrlFileList
        '
        Me.ctrlFileList.ActiveFolder = Nothing
        Me.ctrlFileList.AllowUserToAddRows = False
        Me.ctrlFileList.AllowUserToDeleteRows = False
        Me.ctrlFileList.AllowUserToResizeRows = False
        Me.ctrlFileList.AutoResizeCols = True
        Me.ctrlFileList.BackgroundColor = System.Drawing.Color.White
        Me.ctrlFileList.BorderColor = System.Drawing.Color.Gray
        Me.ctrlFileList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ctrlFileList.ColorGradientSelection = True
        Me.ctrlFileList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        dataGridViewCellStyle2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        dataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ctrlFileList.DefaultCellStyle = dataGridViewCellStyle2
        Me.ctrlFileList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrlFileList.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ctrlFileList.GridColor = System.Drawing.Color.White
        Me.ctrlFileList.Location = New System.Drawing.Point(0, 32)
        Me.ctrlFileList.MultiSelect = False
        Me.ctrlFileList.Name = "ctrlFileList"
        Me.ctrlFileList.ResizeColumn = 1
        Me.ctrlFileList.RowHeadersVisible = False
        Me.ctrlFileList.RowHeadersWidth = 20
        Me.ctrlFileList.RowHeight = 20
        Me.ctrlFileList.ScrollPosition = 0
        Me.ctrlFileList.SelectedKeys = CType(resources.GetObject("ctrlFileList.SelectedKeys"), System.Collections.ArrayList)
        Me.ctrlFileList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ctrlFileList.ShowSubText = False
        Me.ctrlFileList.Size = New System.Drawing.Size(712, 302)
        Me.ctrlFileList.SubTextEndColumn = 0
        Me.ctrlFileList.SubTextHeight = 0
        Me.ctrlFileList.SubTextMultiline = False
        Me.ctrlFileList.SubTextPositionY = 0
        Me.ctrlFileList.SubTextStartColumn = 0
        Me.ctrlFileList.TabIndex = 17
        Me.ctrlFileList.VariantRowMarking = False
        Me.ctrlFileList.Visible = False
        '
        'btnPublish
        '
        Me.btnPublish.AllowDrag = False
        Me.btnPublish.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPublish.BackColor = System.Drawing.Color.Transparent
        Me.btnPublish.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnPublish.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnPublish.ButtonText = "Publish"
        Me.btnPublish.Checked = False
        Me.btnPublish.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.Blue
        Me.btnPublish.DrawEdge = True
        Me.btnPublish.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnPublish.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.btnPublish.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPublish.GlowEnabled = False
        Me.btnPublish.Image = Nothing
        Me.btnPublish.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.Left
        Me.btnPublish.Location = New System.Drawing.Point(232, 377)
        Me.btnPublish.Name = "btnPublish"
        Me.btnPublish.PaintBorder = True
        Me.btnPublish.ShowFocus = True
        Me.btnPublish.Size = New System.Drawing.Size(87, 23)
        Me.btnPublish.TabIndex = 18
        Me.btnPublish.Text = "Publish"
        Me.btnPublish.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.Left
        Me.btnPublish.ToolTip = ""
        Me.btnPublish.UseFixedBackColor = False
        '
        'btnExecute
        '
        Me.btnExecute.AllowDrag = False
        Me.btnExecute.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExecute.BackColor = System.Drawing.Color.Transparent
        Me.btnExecute.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnExecute.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnExecute.ButtonText = "2295"
        Me.btnExecute.Checked = False
        Me.btnExecute.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.Blue
        Me.btnExecute.DrawEdge = True
        Me.btnExecute.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnExecute.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.btnExecute.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExecute.GlowEnabled = False
        Me.btnExecute.Image = Nothing
        Me.btnExecute.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.Left
        Me.btnExecute.Location = New System.Drawing.Point(425, 378)
        Me.btnExecute.Name = "btnExecute"
        Me.btnExecute.PaintBorder = True
        Me.btnExecute.ShowFocus = True
        Me.btnExecute.Size = New System.Drawing.Size(87, 23)
        Me.btnExecute.TabIndex = 19
        Me.btnExecute.LngId = 2295
        Me.btnExecute.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.Left
        Me.btnExecute.ToolTip = ""
        Me.btnExecute.UseFixedBackColor = False
        Me.btnExecute.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.ctrlSearchList)
        Me.Panel1.Controls.Add(Me.ctrlFileList)
        Me.Panel1.Controls.Add(Me.pnlSep)
        Me.Panel1.Controls.Add(Me.pnlLocation)
        Me.Panel1.Location = New System.Drawing.Point(17, 11)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(712, 334)
        Me.Panel1.TabIndex = 20
        '
        'pnlSep
        '
        Me.pnlSep.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSep.Location = New System.Drawing.Point(0, 22)
        Me.pnlSep.Name = "pnlSep"
        Me.pnlSep.Size = New System.Drawing.Size(712, 10)
        Me.pnlSep.TabIndex = 19
        Me.pnlSep.Visible = False
        '
        'pnlLocation
        '
        Me.pnlLocation.Controls.Add(Me.ctrlLocBox)
        Me.pnlLocation.Controls.Add(Me.lblLoc)
        Me.pnlLocation.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLocation.Location = New System.Drawing.Point(0, 0)
        Me.pnlLocation.Name = "pnlLocation"
        Me.pnlLocation.Size = New System.Drawing.Size(712, 22)
        Me.pnlLocation.TabIndex = 18
        Me.pnlLocation.Visible = False
        '
        'FormOpenSaveSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(740, 413)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnExecute)
        Me.Controls.Add(Me.btnPublish)
        Me.Controls.Add(Me.btnRename)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.txtName)
        Me.DoNotUnloadOnClose = True
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(725, 449)
        Me.Name = "FormOpenSaveSearch"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "FormOpenSaveSearch"
        CType(Me.ctrlLocBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnRename, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnRemove, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnOk, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctrlSearchList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctrlFileList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnPublish, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnExecute, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.pnlLocation.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ctrlLocBox As Common.Controls.SipDropDownButton
    Friend WithEvents btnRename As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents btnRemove As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents img As System.Windows.Forms.ImageList
    Friend WithEvents lblLoc As LngSelect.LocalisedControls.Label
    Friend WithEvents btnCancel As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents colCrTme As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnOk As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents colNme As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLMod As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colIco As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lModUsr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPms As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ctrlSearchList As Common.Controls.SipExtendedView
    Friend WithEvents colOwner As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ctrlFileList As Common.Controls.SipFolderView
    Friend WithEvents btnPublish As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents btnExecute As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlLocation As System.Windows.Forms.Panel
    Friend WithEvents pnlSep As System.Windows.Forms.Panel
End Class
