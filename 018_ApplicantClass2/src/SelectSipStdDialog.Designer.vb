<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectSipStdDialog
    Inherits System.Windows.Forms.Form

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
        Me.TopTLV = New RentaRia.TreeListViewCtrl()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.BtnPlus = New System.Windows.Forms.Button()
        Me.BtnMinus = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TopArea = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdHelp = New RentaRia.ButtonExt()
        Me.lblFoundCount1 = New RentaRia.LabelExt()
        Me.LabelSelectAllOrNone1 = New RentaRia.LabelExt()
        Me.btnSelAll1 = New RentaRia.ButtonExt()
        Me.lblSelectedCount1 = New RentaRia.LabelExt()
        Me.btnAdd = New RentaRia.ButtonExt()
        Me.BottomArea = New System.Windows.Forms.TableLayoutPanel()
        Me.BottomTLV = New RentaRia.TreeViewExt()
        Me.lblSelectedCount2 = New RentaRia.LabelExt()
        Me.btnRemove = New RentaRia.ButtonExt()
        Me.LabelSelectAllOrNone2 = New RentaRia.LabelExt()
        Me.btnSelAll2 = New RentaRia.ButtonExt()
        Me.lblFoundCount2 = New RentaRia.LabelExt()
        Me.btnAddOrginalNamesToSearch = New RentaRia.ButtonExt()
        Me.btnOk = New RentaRia.ButtonExt()
        Me.btnCancel = New RentaRia.ButtonExt()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TopArea.SuspendLayout()
        Me.BottomArea.SuspendLayout()
        Me.SuspendLayout()
        '
        'TopTLV
        '
        Me.TopTLV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TopTLV.Location = New System.Drawing.Point(3, 3)
        Me.TopTLV.Margin = New System.Windows.Forms.Padding(0)
        Me.TopTLV.Name = "TopTLV"
        Me.TopTLV.Size = New System.Drawing.Size(539, 235)
        Me.TopTLV.TabIndex = 1
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(3, 3)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TopArea.SetRowSpan(Me.TabControl1, 8)
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(553, 267)
        Me.TabControl1.TabIndex = 2
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.TopTLV)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(545, 241)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'BtnPlus
        '
        Me.BtnPlus.Dock = System.Windows.Forms.DockStyle.Right
        Me.BtnPlus.Location = New System.Drawing.Point(560, 3)
        Me.BtnPlus.Name = "BtnPlus"
        Me.BtnPlus.Size = New System.Drawing.Size(27, 26)
        Me.BtnPlus.TabIndex = 3
        Me.BtnPlus.Text = "+"
        Me.BtnPlus.UseVisualStyleBackColor = True
        '
        'BtnMinus
        '
        Me.BtnMinus.Dock = System.Windows.Forms.DockStyle.Left
        Me.BtnMinus.Location = New System.Drawing.Point(593, 3)
        Me.BtnMinus.Name = "BtnMinus"
        Me.BtnMinus.Size = New System.Drawing.Size(27, 26)
        Me.BtnMinus.TabIndex = 4
        Me.BtnMinus.Text = "-"
        Me.BtnMinus.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.Color.Gray
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainer1.Panel1.Controls.Add(Me.TopArea)
        Me.SplitContainer1.Panel1MinSize = 175
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainer1.Panel2.Controls.Add(Me.BottomArea)
        Me.SplitContainer1.Size = New System.Drawing.Size(696, 525)
        Me.SplitContainer1.SplitterDistance = 270
        Me.SplitContainer1.SplitterWidth = 6
        Me.SplitContainer1.TabIndex = 0
        '
        'TopArea
        '
        Me.TopArea.AutoSize = True
        Me.TopArea.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TopArea.ColumnCount = 4
        Me.TopArea.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 80.0!))
        Me.TopArea.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.TopArea.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.TopArea.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TopArea.Controls.Add(Me.TabControl1, 0, 0)
        Me.TopArea.Controls.Add(Me.BtnPlus, 1, 0)
        Me.TopArea.Controls.Add(Me.BtnMinus, 2, 0)
        Me.TopArea.Controls.Add(Me.cmdHelp, 3, 0)
        Me.TopArea.Controls.Add(Me.lblFoundCount1, 1, 1)
        Me.TopArea.Controls.Add(Me.LabelSelectAllOrNone1, 1, 3)
        Me.TopArea.Controls.Add(Me.btnSelAll1, 1, 4)
        Me.TopArea.Controls.Add(Me.lblSelectedCount1, 1, 6)
        Me.TopArea.Controls.Add(Me.btnAdd, 1, 7)
        Me.TopArea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TopArea.Location = New System.Drawing.Point(0, 0)
        Me.TopArea.Name = "TopArea"
        Me.TopArea.RowCount = 8
        Me.TopArea.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TopArea.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TopArea.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TopArea.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TopArea.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TopArea.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TopArea.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TopArea.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TopArea.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TopArea.Size = New System.Drawing.Size(696, 270)
        Me.TopArea.TabIndex = 0
        '
        'cmdHelp
        '
        Me.cmdHelp.BackColor = System.Drawing.Color.Transparent
        Me.cmdHelp.Dock = System.Windows.Forms.DockStyle.Right
        Me.cmdHelp.ForeColor = System.Drawing.Color.Blue
        Me.cmdHelp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdHelp.Location = New System.Drawing.Point(645, 3)
        Me.cmdHelp.MinimumSize = New System.Drawing.Size(27, 20)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.ReadState = RentaRia.ButtonExt.State.Text
        Me.cmdHelp.Size = New System.Drawing.Size(48, 20)
        Me.cmdHelp.TabIndex = 59
        Me.cmdHelp.Text = "?"
        Me.cmdHelp.TooltipText = ""
        Me.cmdHelp.UseVisualStyleBackColor = False
        '
        'lblFoundCount1
        '
        Me.lblFoundCount1.AutoSize = True
        Me.TopArea.SetColumnSpan(Me.lblFoundCount1, 3)
        Me.lblFoundCount1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFoundCount1.Location = New System.Drawing.Point(559, 32)
        Me.lblFoundCount1.Name = "lblFoundCount1"
        Me.lblFoundCount1.Size = New System.Drawing.Size(134, 13)
        Me.lblFoundCount1.TabIndex = 54
        Me.lblFoundCount1.Text = "An..."
        Me.lblFoundCount1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelSelectAllOrNone1
        '
        Me.LabelSelectAllOrNone1.AutoSize = True
        Me.TopArea.SetColumnSpan(Me.LabelSelectAllOrNone1, 3)
        Me.LabelSelectAllOrNone1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LabelSelectAllOrNone1.Location = New System.Drawing.Point(559, 117)
        Me.LabelSelectAllOrNone1.Name = "LabelSelectAllOrNone1"
        Me.LabelSelectAllOrNone1.Size = New System.Drawing.Size(134, 13)
        Me.LabelSelectAllOrNone1.TabIndex = 51
        Me.LabelSelectAllOrNone1.Text = "Au..."
        Me.LabelSelectAllOrNone1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSelAll1
        '
        Me.btnSelAll1.BackColor = System.Drawing.Color.Transparent
        Me.TopArea.SetColumnSpan(Me.btnSelAll1, 3)
        Me.btnSelAll1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSelAll1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSelAll1.Location = New System.Drawing.Point(559, 133)
        Me.btnSelAll1.MinimumSize = New System.Drawing.Size(27, 20)
        Me.btnSelAll1.Name = "btnSelAll1"
        Me.btnSelAll1.ReadState = RentaRia.ButtonExt.State.Text
        Me.btnSelAll1.Size = New System.Drawing.Size(134, 20)
        Me.btnSelAll1.TabIndex = 52
        Me.btnSelAll1.Text = "Alle auswählen"
        Me.btnSelAll1.TooltipText = ""
        Me.btnSelAll1.UseVisualStyleBackColor = False
        '
        'lblSelectedCount1
        '
        Me.lblSelectedCount1.AutoSize = True
        Me.TopArea.SetColumnSpan(Me.lblSelectedCount1, 3)
        Me.lblSelectedCount1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSelectedCount1.Location = New System.Drawing.Point(559, 229)
        Me.lblSelectedCount1.Name = "lblSelectedCount1"
        Me.lblSelectedCount1.Size = New System.Drawing.Size(134, 13)
        Me.lblSelectedCount1.TabIndex = 57
        Me.lblSelectedCount1.Text = "Au..."
        Me.lblSelectedCount1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnAdd
        '
        Me.btnAdd.BackColor = System.Drawing.Color.Transparent
        Me.TopArea.SetColumnSpan(Me.btnAdd, 3)
        Me.btnAdd.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnAdd.Image = My.Resources.Resources.down
        Me.btnAdd.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAdd.Location = New System.Drawing.Point(559, 245)
        Me.btnAdd.MinimumSize = New System.Drawing.Size(27, 20)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.ReadState = RentaRia.ButtonExt.State.Text
        Me.btnAdd.Size = New System.Drawing.Size(134, 22)
        Me.btnAdd.TabIndex = 56
        Me.btnAdd.Text = "Hinzufü..."
        Me.btnAdd.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAdd.TooltipText = ""
        Me.btnAdd.UseVisualStyleBackColor = False
        '
        'BottomArea
        '
        Me.BottomArea.AutoSize = True
        Me.BottomArea.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.BottomArea.ColumnCount = 4
        Me.BottomArea.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.BottomArea.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.BottomArea.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.BottomArea.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.BottomArea.Controls.Add(Me.BottomTLV, 0, 0)
        Me.BottomArea.Controls.Add(Me.lblSelectedCount2, 2, 1)
        Me.BottomArea.Controls.Add(Me.btnRemove, 2, 2)
        Me.BottomArea.Controls.Add(Me.LabelSelectAllOrNone2, 2, 4)
        Me.BottomArea.Controls.Add(Me.btnSelAll2, 2, 5)
        Me.BottomArea.Controls.Add(Me.lblFoundCount2, 2, 7)
        Me.BottomArea.Controls.Add(Me.btnAddOrginalNamesToSearch, 0, 8)
        Me.BottomArea.Controls.Add(Me.btnOk, 1, 8)
        Me.BottomArea.Controls.Add(Me.btnCancel, 2, 8)
        Me.BottomArea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BottomArea.Location = New System.Drawing.Point(0, 0)
        Me.BottomArea.Name = "BottomArea"
        Me.BottomArea.RowCount = 9
        Me.BottomArea.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.BottomArea.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.BottomArea.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.BottomArea.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.BottomArea.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.BottomArea.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.BottomArea.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.BottomArea.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.BottomArea.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.BottomArea.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.BottomArea.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.BottomArea.Size = New System.Drawing.Size(696, 249)
        Me.BottomArea.TabIndex = 0
        '
        'BottomTLV
        '
        Me.BottomTLV.CheckBoxes = True
        Me.BottomTLV.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BottomArea.SetColumnSpan(Me.BottomTLV, 2)
        Me.BottomTLV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BottomTLV.FullRowSelect = True
        Me.BottomTLV.Location = New System.Drawing.Point(0, 0)
        Me.BottomTLV.Margin = New System.Windows.Forms.Padding(0)
        Me.BottomTLV.Name = "BottomTLV"
        Me.BottomArea.SetRowSpan(Me.BottomTLV, 8)
        Me.BottomTLV.Size = New System.Drawing.Size(556, 200)
        Me.BottomTLV.TabIndex = 0
        '
        'lblSelectedCount2
        '
        Me.lblSelectedCount2.AutoSize = True
        Me.BottomArea.SetColumnSpan(Me.lblSelectedCount2, 2)
        Me.lblSelectedCount2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblSelectedCount2.Location = New System.Drawing.Point(559, 35)
        Me.lblSelectedCount2.Name = "lblSelectedCount2"
        Me.lblSelectedCount2.Size = New System.Drawing.Size(134, 13)
        Me.lblSelectedCount2.TabIndex = 61
        Me.lblSelectedCount2.Text = "Ausgewäh..."
        Me.lblSelectedCount2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnRemove
        '
        Me.btnRemove.BackColor = System.Drawing.Color.Transparent
        Me.BottomArea.SetColumnSpan(Me.btnRemove, 2)
        Me.btnRemove.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnRemove.Image = My.Resources.Resources.up
        Me.btnRemove.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRemove.Location = New System.Drawing.Point(559, 51)
        Me.btnRemove.MinimumSize = New System.Drawing.Size(27, 20)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.ReadState = RentaRia.ButtonExt.State.Text
        Me.btnRemove.Size = New System.Drawing.Size(134, 22)
        Me.btnRemove.TabIndex = 36
        Me.btnRemove.Text = "Entfer..."
        Me.btnRemove.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnRemove.TooltipText = ""
        Me.btnRemove.UseVisualStyleBackColor = False
        '
        'LabelSelectAllOrNone2
        '
        Me.LabelSelectAllOrNone2.AutoSize = True
        Me.BottomArea.SetColumnSpan(Me.LabelSelectAllOrNone2, 2)
        Me.LabelSelectAllOrNone2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LabelSelectAllOrNone2.Location = New System.Drawing.Point(559, 111)
        Me.LabelSelectAllOrNone2.Name = "LabelSelectAllOrNone2"
        Me.LabelSelectAllOrNone2.Size = New System.Drawing.Size(134, 13)
        Me.LabelSelectAllOrNone2.TabIndex = 51
        Me.LabelSelectAllOrNone2.Text = "Auswahl"
        Me.LabelSelectAllOrNone2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSelAll2
        '
        Me.btnSelAll2.BackColor = System.Drawing.Color.Transparent
        Me.BottomArea.SetColumnSpan(Me.btnSelAll2, 2)
        Me.btnSelAll2.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnSelAll2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSelAll2.Location = New System.Drawing.Point(559, 127)
        Me.btnSelAll2.MinimumSize = New System.Drawing.Size(27, 20)
        Me.btnSelAll2.Name = "btnSelAll2"
        Me.btnSelAll2.ReadState = RentaRia.ButtonExt.State.Text
        Me.btnSelAll2.Size = New System.Drawing.Size(134, 20)
        Me.btnSelAll2.TabIndex = 35
        Me.btnSelAll2.Text = "Alle auswählen"
        Me.btnSelAll2.TooltipText = ""
        Me.btnSelAll2.UseVisualStyleBackColor = False
        '
        'lblFoundCount2
        '
        Me.lblFoundCount2.AutoSize = True
        Me.BottomArea.SetColumnSpan(Me.lblFoundCount2, 2)
        Me.lblFoundCount2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblFoundCount2.Location = New System.Drawing.Point(559, 187)
        Me.lblFoundCount2.Name = "lblFoundCount2"
        Me.lblFoundCount2.Size = New System.Drawing.Size(134, 13)
        Me.lblFoundCount2.TabIndex = 38
        Me.lblFoundCount2.Text = "Anzahl:"
        Me.lblFoundCount2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnAddOrginalNamesToSearch
        '
        Me.btnAddOrginalNamesToSearch.BackColor = System.Drawing.Color.Transparent
        Me.btnAddOrginalNamesToSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnAddOrginalNamesToSearch.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAddOrginalNamesToSearch.Location = New System.Drawing.Point(3, 203)
        Me.btnAddOrginalNamesToSearch.MinimumSize = New System.Drawing.Size(27, 20)
        Me.btnAddOrginalNamesToSearch.Name = "btnAddOrginalNamesToSearch"
        Me.btnAddOrginalNamesToSearch.ReadState = RentaRia.ButtonExt.State.Text
        Me.btnAddOrginalNamesToSearch.Size = New System.Drawing.Size(342, 20)
        Me.btnAddOrginalNamesToSearch.TabIndex = 65
        Me.btnAddOrginalNamesToSearch.Text = "Ursprüngliche Namen zur Suche hi..."
        Me.btnAddOrginalNamesToSearch.TooltipText = ""
        Me.btnAddOrginalNamesToSearch.UseVisualStyleBackColor = False
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.Color.Transparent
        Me.btnOk.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOk.Location = New System.Drawing.Point(351, 203)
        Me.btnOk.MinimumSize = New System.Drawing.Size(27, 20)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.ReadState = RentaRia.ButtonExt.State.Text
        Me.btnOk.Size = New System.Drawing.Size(202, 20)
        Me.btnOk.TabIndex = 52
        Me.btnOk.Text = "Zur Suche hinzufü..."
        Me.btnOk.TooltipText = ""
        Me.btnOk.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.BottomArea.SetColumnSpan(Me.btnCancel, 2)
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(559, 203)
        Me.btnCancel.MinimumSize = New System.Drawing.Size(27, 20)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.ReadState = RentaRia.ButtonExt.State.Text
        Me.btnCancel.Size = New System.Drawing.Size(134, 20)
        Me.btnCancel.TabIndex = 53
        Me.btnCancel.Text = "Abbrechen"
        Me.btnCancel.TooltipText = ""
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'SelectSipStdDialog
        '
        Me.ClientSize = New System.Drawing.Size(696, 525)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimumSize = New System.Drawing.Size(568, 407)
        Me.Name = "SelectSipStdDialog"
        Me.Text = "SIP Standard Anmelder auswählen"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.TopArea.ResumeLayout(False)
        Me.TopArea.PerformLayout()
        Me.BottomArea.ResumeLayout(False)
        Me.BottomArea.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents TopArea As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BottomArea As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TopTLV As RentaRia.TreeListViewCtrl
    Friend WithEvents BtnPlus As System.Windows.Forms.Button
    Friend WithEvents BtnMinus As System.Windows.Forms.Button
    Friend WithEvents LabelSelectAllOrNone2 As RentaRia.LabelExt
    Friend WithEvents lblFoundCount1 As RentaRia.LabelExt
    Friend WithEvents lblFoundCount2 As RentaRia.LabelExt
    Friend WithEvents lblSelectedCount1 As RentaRia.LabelExt
    Friend WithEvents lblSelectedCount2 As RentaRia.LabelExt
    Friend WithEvents btnSelAll1 As RentaRia.ButtonExt
    Friend WithEvents btnSelAll2 As RentaRia.ButtonExt
    Friend WithEvents btnAdd As RentaRia.ButtonExt
    Friend WithEvents btnRemove As RentaRia.ButtonExt
    Friend WithEvents LabelSelectAllOrNone1 As RentaRia.LabelExt
    Friend WithEvents btnCancel As RentaRia.ButtonExt
    Friend WithEvents btnOk As RentaRia.ButtonExt
    Friend WithEvents cmdHelp As RentaRia.ButtonExt
    Friend WithEvents btnAddOrginalNamesToSearch As RentaRia.ButtonExt
    Friend WithEvents BottomTLV As RentaRia.TreeViewExt
    Protected WithEvents _tlvc As RentaRia.TreeListViewCtrl
End Class
