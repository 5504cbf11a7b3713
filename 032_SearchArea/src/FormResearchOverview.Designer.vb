<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormResearchOverview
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
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewRowExt1 As RentaRia.DataGridViewRowExt = New RentaRia.DataGridViewRowExt()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormResearchOverview))
        Me.ctrlSearchList = New RentaRia.DataGridViewExt()
        Me.colIco = New System.Windows.Forms.DataGridViewImageColumn()
        Me.colNme = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCrTme = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLMod = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lModUsr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colOwner = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPms = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.lblLoc = New RentaRia.LabelExt()
        Me.ctrlLocBox = New RentaRia.ComboBoxExt()
        Me.TopPanel = New System.Windows.Forms.Panel()
        Me.MiddlePanel = New System.Windows.Forms.Panel()
        Me.BottomPanel = New System.Windows.Forms.Panel()
        Me.btnExecute = New RentaRia.ButtonExt()
        Me.btnPublish = New RentaRia.ButtonExt()
        Me.btnRename = New RentaRia.ButtonExt()
        Me.btnRemove = New RentaRia.ButtonExt()
        Me.btnCancel = New RentaRia.ButtonExt()
        Me.btnOk = New RentaRia.ButtonExt()
        Me.img = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.ctrlSearchList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TopPanel.SuspendLayout()
        Me.MiddlePanel.SuspendLayout()
        Me.BottomPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ctrlSearchList
        '
        Me.ctrlSearchList.AllowUserToAddRows = False
        Me.ctrlSearchList.AllowUserToDeleteRows = False
        Me.ctrlSearchList.AllowUserToResizeRows = False
        Me.ctrlSearchList.BackgroundColor = System.Drawing.Color.White
        Me.ctrlSearchList.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ctrlSearchList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.ctrlSearchList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ctrlSearchList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colIco, Me.colNme, Me.colCrTme, Me.colLMod, Me.lModUsr, Me.colOwner, Me.colPms})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ctrlSearchList.DefaultCellStyle = DataGridViewCellStyle2
        Me.ctrlSearchList.Dock = System.Windows.Forms.DockStyle.Top
        Me.ctrlSearchList.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ctrlSearchList.GridColor = System.Drawing.Color.White
        Me.ctrlSearchList.Location = New System.Drawing.Point(0, 0)
        Me.ctrlSearchList.MultiSelect = False
        Me.ctrlSearchList.Name = "ctrlSearchList"
        Me.ctrlSearchList.RowHeadersVisible = False
        Me.ctrlSearchList.RowHeadersWidth = 20
        DataGridViewRowExt1.Height = 28
        DataGridViewRowExt1.Key = CType(-1, Long)
        DataGridViewRowExt1.UniqueKey = Nothing
        Me.ctrlSearchList.RowTemplate = DataGridViewRowExt1
        Me.ctrlSearchList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ctrlSearchList.Size = New System.Drawing.Size(740, 268)
        Me.ctrlSearchList.TabIndex = 9
        '
        'colIco
        '
        Me.colIco.HeaderText = ""
        Me.colIco.Name = "colIco"
        Me.colIco.Width = 21
        '
        'colNme
        '
        Me.colNme.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colNme.HeaderText = "Name"
        Me.colNme.Name = "colNme"
        '
        'colCrTme
        '
        Me.colCrTme.Name = "colCrTme"
        Me.colCrTme.Width = 150
        '
        'colLMod
        '
        Me.colLMod.Name = "colLMod"
        Me.colLMod.Width = 150
        '
        'lModUsr
        '
        Me.lModUsr.Name = "lModUsr"
        Me.lModUsr.Width = 60
        '
        'colOwner
        '
        Me.colOwner.Name = "colOwner"
        Me.colOwner.Width = 60
        '
        'colPms
        '
        Me.colPms.Name = "colPms"
        Me.colPms.Width = 60
        '
        'txtName
        '
        Me.txtName.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.txtName.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.txtName.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.txtName.Location = New System.Drawing.Point(0, 300)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(740, 28)
        Me.txtName.TabIndex = 10
        Me.txtName.WordWrap = False
        '
        'lblLoc
        '
        Me.lblLoc.BackColor = System.Drawing.Color.Transparent
        Me.lblLoc.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblLoc.Image = Global.SearchArea.My.Resources.Resources.globe_green
        Me.lblLoc.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblLoc.Location = New System.Drawing.Point(0, 0)
        Me.lblLoc.Name = "lblLoc"
        Me.lblLoc.Size = New System.Drawing.Size(133, 20)
        Me.lblLoc.TabIndex = 13
        Me.lblLoc.Text = "Loca..."
        Me.lblLoc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ctrlLocBox
        '
        Me.ctrlLocBox.Dock = System.Windows.Forms.DockStyle.Right
        Me.ctrlLocBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ctrlLocBox.ItemHeight = 20
        Me.ctrlLocBox.Location = New System.Drawing.Point(313, 0)
        Me.ctrlLocBox.MinimumSize = New System.Drawing.Size(23, 0)
        Me.ctrlLocBox.Name = "ctrlLocBox"
        Me.ctrlLocBox.SelectedKey = CType(-1, Long)
        Me.ctrlLocBox.Size = New System.Drawing.Size(427, 28)
        Me.ctrlLocBox.TabIndex = 16
        '
        'TopPanel
        '
        Me.TopPanel.Controls.Add(Me.lblLoc)
        Me.TopPanel.Controls.Add(Me.ctrlLocBox)
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopPanel.Name = "TopPanel"
        Me.TopPanel.Size = New System.Drawing.Size(740, 33)
        Me.TopPanel.TabIndex = 1
        '
        'MiddlePanel
        '
        Me.MiddlePanel.Controls.Add(Me.ctrlSearchList)
        Me.MiddlePanel.Controls.Add(Me.txtName)
        Me.MiddlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.MiddlePanel.Location = New System.Drawing.Point(0, 33)
        Me.MiddlePanel.Name = "MiddlePanel"
        Me.MiddlePanel.Size = New System.Drawing.Size(740, 328)
        Me.MiddlePanel.TabIndex = 1
        '
        'BottomPanel
        '
        Me.BottomPanel.Controls.Add(Me.btnExecute)
        Me.BottomPanel.Controls.Add(Me.btnPublish)
        Me.BottomPanel.Controls.Add(Me.btnRename)
        Me.BottomPanel.Controls.Add(Me.btnRemove)
        Me.BottomPanel.Controls.Add(Me.btnCancel)
        Me.BottomPanel.Controls.Add(Me.btnOk)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Location = New System.Drawing.Point(0, 380)
        Me.BottomPanel.Name = "BottomPanel"
        Me.BottomPanel.Size = New System.Drawing.Size(740, 33)
        Me.BottomPanel.TabIndex = 1
        '
        'btnExecute
        '
        Me.btnExecute.AutoSize = True
        Me.btnExecute.BackColor = System.Drawing.Color.Transparent
        Me.btnExecute.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnExecute.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExecute.Location = New System.Drawing.Point(217, 0)
        Me.btnExecute.Name = "btnExecute"
        Me.btnExecute.Size = New System.Drawing.Size(107, 26)
        Me.btnExecute.TabIndex = 19
        Me.btnExecute.ReadState = 0
        Me.btnExecute.Text = "Ausführen"
        Me.btnExecute.TooltipText = ""
        Me.btnExecute.UseVisualStyleBackColor = False
        Me.btnExecute.Visible = False
        '
        'btnPublish
        '
        Me.btnPublish.AutoSize = True
        Me.btnPublish.BackColor = System.Drawing.Color.Transparent
        Me.btnPublish.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnPublish.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPublish.Location = New System.Drawing.Point(108, 0)
        Me.btnPublish.Name = "btnPublish"
        Me.btnPublish.Size = New System.Drawing.Size(109, 26)
        Me.btnPublish.TabIndex = 18
        Me.btnPublish.ReadState = 0
        Me.btnPublish.Text = "Veröffen..."
        Me.btnPublish.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPublish.TooltipText = ""
        Me.btnPublish.UseVisualStyleBackColor = False
        '
        'btnRename
        '
        Me.btnRename.AutoSize = True
        Me.btnRename.BackColor = System.Drawing.Color.Transparent
        Me.btnRename.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnRename.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRename.Location = New System.Drawing.Point(0, 0)
        Me.btnRename.Name = "btnRename"
        Me.btnRename.Size = New System.Drawing.Size(108, 26)
        Me.btnRename.TabIndex = 15
        Me.btnRename.ReadState = 0
        Me.btnRename.Text = "Umbene..."
        Me.btnRename.TooltipText = ""
        Me.btnRename.UseVisualStyleBackColor = False
        '
        'btnRemove
        '
        Me.btnRemove.AutoSize = True
        Me.btnRemove.BackColor = System.Drawing.Color.Transparent
        Me.btnRemove.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnRemove.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRemove.Location = New System.Drawing.Point(421, 0)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(103, 26)
        Me.btnRemove.TabIndex = 14
        Me.btnRemove.ReadState = 0
        Me.btnRemove.Text = "Entf..."
        Me.btnRemove.TooltipText = ""
        Me.btnRemove.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.AutoSize = True
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(524, 0)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(111, 26)
        Me.btnCancel.TabIndex = 12
        Me.btnCancel.ReadState = 0
        Me.btnCancel.Text = "Abbrechen"
        Me.btnCancel.TooltipText = ""
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnOk
        '
        Me.btnOk.AutoSize = True
        Me.btnOk.BackColor = System.Drawing.Color.Transparent
        Me.btnOk.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOk.Location = New System.Drawing.Point(635, 0)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(105, 26)
        Me.btnOk.TabIndex = 11
        Me.btnOk.ReadState = 0
        Me.btnOk.Text = "OK"
        Me.btnOk.TooltipText = ""
        Me.btnOk.UseVisualStyleBackColor = False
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
        'FormResearchOverview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(740, 413)
        Me.Controls.Add(Me.MiddlePanel)
        Me.Controls.Add(Me.TopPanel)
        Me.Controls.Add(Me.BottomPanel)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(725, 449)
        Me.Name = "FormResearchOverview"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "FormOpenSaveSearch"
        CType(Me.ctrlSearchList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TopPanel.ResumeLayout(False)
        Me.MiddlePanel.ResumeLayout(False)
        Me.MiddlePanel.PerformLayout()
        Me.BottomPanel.ResumeLayout(False)
        Me.BottomPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents MiddlePanel As System.Windows.Forms.Panel
    Friend WithEvents BottomPanel As System.Windows.Forms.Panel
    Friend WithEvents img As System.Windows.Forms.ImageList
    Friend WithEvents lblLoc As RentaRia.LabelExt
    Friend WithEvents ctrlSearchList As RentaRia.DataGridViewExt
    Friend WithEvents ctrlLocBox As RentaRia.ComboBoxExt
    Friend WithEvents colCrTme As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNme As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLMod As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colIco As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents colPms As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colOwner As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lModUsr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents btnRename As RentaRia.ButtonExt
    Friend WithEvents btnRemove As RentaRia.ButtonExt
    Friend WithEvents btnCancel As RentaRia.ButtonExt
    Friend WithEvents btnOk As RentaRia.ButtonExt
    Friend WithEvents btnPublish As RentaRia.ButtonExt
    Friend WithEvents btnExecute As RentaRia.ButtonExt
End Class
