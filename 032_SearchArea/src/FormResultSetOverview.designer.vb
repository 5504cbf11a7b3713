<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormResultSetOverview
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
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewRowExt1 As RentaRia.DataGridViewRowExt = New RentaRia.DataGridViewRowExt()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.RightPanel = New System.Windows.Forms.Panel()
        Me.btnClear = New RentaRia.ButtonExt()
        Me.btnPublish = New RentaRia.ButtonExt()
        Me.btnRename = New RentaRia.ButtonExt()
        Me.btnReplace = New RentaRia.ButtonExt()
        Me.btnAppend = New RentaRia.ButtonExt()
        Me.btnRemove = New RentaRia.ButtonExt()
        Me.btnNew = New RentaRia.ButtonExt()
        Me.btnCancel = New RentaRia.ButtonExt()
        Me.btnOpen = New RentaRia.ButtonExt()
        Me.orgResLst = New RentaRia.DataGridViewExt()
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCrTme = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCnt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPms = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RightPanel.SuspendLayout()
        CType(Me.orgResLst, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RightPanel
        '
        Me.RightPanel.Controls.Add(Me.btnClear)
        Me.RightPanel.Controls.Add(Me.btnPublish)
        Me.RightPanel.Controls.Add(Me.btnRename)
        Me.RightPanel.Controls.Add(Me.btnReplace)
        Me.RightPanel.Controls.Add(Me.btnAppend)
        Me.RightPanel.Controls.Add(Me.btnRemove)
        Me.RightPanel.Controls.Add(Me.btnNew)
        Me.RightPanel.Controls.Add(Me.btnCancel)
        Me.RightPanel.Controls.Add(Me.btnOpen)
        Me.RightPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.RightPanel.Location = New System.Drawing.Point(835, 0)
        Me.RightPanel.Name = "RightPanel"
        Me.RightPanel.Size = New System.Drawing.Size(178, 412)
        Me.RightPanel.TabIndex = 0
        '
        'btnClear
        '
        Me.btnClear.AutoSize = True
        Me.btnClear.BackColor = System.Drawing.Color.Transparent
        Me.btnClear.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnClear.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClear.Location = New System.Drawing.Point(0, 95)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.ReadState = RentaRia.ButtonExt.EReadState.eRSNone
        Me.btnClear.Size = New System.Drawing.Size(178, 19)
        Me.btnClear.TabIndex = 18
        Me.btnClear.Text = "Clear"
        Me.btnClear.TooltipText = ""
        Me.btnClear.UseVisualStyleBackColor = False
        '
        'btnPublish
        '
        Me.btnPublish.AutoSize = True
        Me.btnPublish.BackColor = System.Drawing.Color.Transparent
        Me.btnPublish.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnPublish.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPublish.Location = New System.Drawing.Point(0, 351)
        Me.btnPublish.Name = "btnPublish"
        Me.btnPublish.ReadState = RentaRia.ButtonExt.EReadState.eRSNone
        Me.btnPublish.Size = New System.Drawing.Size(178, 19)
        Me.btnPublish.TabIndex = 17
        Me.btnPublish.Text = "Publish"
        Me.btnPublish.TooltipText = ""
        Me.btnPublish.UseVisualStyleBackColor = False
        '
        'btnRename
        '
        Me.btnRename.AutoSize = True
        Me.btnRename.BackColor = System.Drawing.Color.Transparent
        Me.btnRename.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnRename.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRename.Location = New System.Drawing.Point(0, 76)
        Me.btnRename.Name = "btnRename"
        Me.btnRename.ReadState = RentaRia.ButtonExt.EReadState.eRSNone
        Me.btnRename.Size = New System.Drawing.Size(178, 19)
        Me.btnRename.TabIndex = 16
        Me.btnRename.Text = "Rename"
        Me.btnRename.TooltipText = ""
        Me.btnRename.UseVisualStyleBackColor = False
        '
        'btnReplace
        '
        Me.btnReplace.AutoSize = True
        Me.btnReplace.BackColor = System.Drawing.Color.Transparent
        Me.btnReplace.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnReplace.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnReplace.Location = New System.Drawing.Point(0, 57)
        Me.btnReplace.Name = "btnReplace"
        Me.btnReplace.ReadState = RentaRia.ButtonExt.EReadState.eRSNone
        Me.btnReplace.Size = New System.Drawing.Size(178, 19)
        Me.btnReplace.TabIndex = 15
        Me.btnReplace.Text = "Replace"
        Me.btnReplace.TooltipText = ""
        Me.btnReplace.UseVisualStyleBackColor = False
        '
        'btnAppend
        '
        Me.btnAppend.AutoSize = True
        Me.btnAppend.BackColor = System.Drawing.Color.Transparent
        Me.btnAppend.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnAppend.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAppend.Location = New System.Drawing.Point(0, 38)
        Me.btnAppend.Name = "btnAppend"
        Me.btnAppend.ReadState = RentaRia.ButtonExt.EReadState.eRSNone
        Me.btnAppend.Size = New System.Drawing.Size(178, 19)
        Me.btnAppend.TabIndex = 14
        Me.btnAppend.Text = "Append"
        Me.btnAppend.TooltipText = ""
        Me.btnAppend.UseVisualStyleBackColor = False
        '
        'btnRemove
        '
        Me.btnRemove.AutoSize = True
        Me.btnRemove.BackColor = System.Drawing.Color.Transparent
        Me.btnRemove.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnRemove.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRemove.Location = New System.Drawing.Point(0, 370)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.ReadState = RentaRia.ButtonExt.EReadState.eRSNone
        Me.btnRemove.Size = New System.Drawing.Size(178, 19)
        Me.btnRemove.TabIndex = 13
        Me.btnRemove.Text = "Remove"
        Me.btnRemove.TooltipText = ""
        Me.btnRemove.UseVisualStyleBackColor = False
        '
        'btnNew
        '
        Me.btnNew.AutoSize = True
        Me.btnNew.BackColor = System.Drawing.Color.Transparent
        Me.btnNew.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnNew.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnNew.Location = New System.Drawing.Point(0, 19)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.ReadState = RentaRia.ButtonExt.EReadState.eRSNone
        Me.btnNew.Size = New System.Drawing.Size(178, 19)
        Me.btnNew.TabIndex = 12
        Me.btnNew.Text = "New"
        Me.btnNew.TooltipText = ""
        Me.btnNew.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.AutoSize = True
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(0, 389)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.ReadState = RentaRia.ButtonExt.EReadState.eRSNone
        Me.btnCancel.Size = New System.Drawing.Size(178, 19)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.TooltipText = ""
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnOpen
        '
        Me.btnOpen.AutoSize = True
        Me.btnOpen.BackColor = System.Drawing.Color.Transparent
        Me.btnOpen.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnOpen.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOpen.Location = New System.Drawing.Point(0, 0)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.ReadState = RentaRia.ButtonExt.EReadState.eRSNone
        Me.btnOpen.Size = New System.Drawing.Size(178, 19)
        Me.btnOpen.TabIndex = 10
        Me.btnOpen.Text = "Open"
        Me.btnOpen.TooltipText = ""
        Me.btnOpen.UseVisualStyleBackColor = False
        '
        'orgResLst
        '
        Me.orgResLst.AllowDrop = True
        Me.orgResLst.AllowUserToAddRows = False
        Me.orgResLst.AllowUserToDeleteRows = False
        Me.orgResLst.AllowUserToResizeRows = False
        Me.orgResLst.BackgroundColor = System.Drawing.Color.White
        Me.orgResLst.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.orgResLst.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.orgResLst.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.orgResLst.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colName, Me.colCrTme, Me.colCnt, Me.colPms})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.orgResLst.DefaultCellStyle = DataGridViewCellStyle4
        Me.orgResLst.Dock = System.Windows.Forms.DockStyle.Left
        Me.orgResLst.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.orgResLst.GridColor = System.Drawing.Color.White
        Me.orgResLst.Location = New System.Drawing.Point(0, 0)
        Me.orgResLst.MultiSelect = False
        Me.orgResLst.Name = "orgResLst"
        Me.orgResLst.RowHeadersVisible = False
        DataGridViewRowExt1.Height = 28
        DataGridViewRowExt1.Key = -1
        DataGridViewRowExt1.UniqueKey = Nothing
        Me.orgResLst.RowTemplate = DataGridViewRowExt1
        Me.orgResLst.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.orgResLst.Size = New System.Drawing.Size(829, 412)
        Me.orgResLst.TabIndex = 9
        '
        'colName
        '
        Me.colName.Name = "colName"
        '
        'colCrTme
        '
        Me.colCrTme.Name = "colCrTme"
        Me.colCrTme.ReadOnly = True
        Me.colCrTme.Width = 185
        '
        'colCnt
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.colCnt.DefaultCellStyle = DataGridViewCellStyle5
        Me.colCnt.Name = "colCnt"
        '
        'colPms
        '
        Me.colPms.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colPms.Name = "colPms"
        Me.colPms.ReadOnly = True
        '
        'FormResultSetOverview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1013, 412)
        Me.Controls.Add(Me.RightPanel)
        Me.Controls.Add(Me.orgResLst)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormResultSetOverview"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "FormResultSet"
        Me.RightPanel.ResumeLayout(False)
        Me.RightPanel.PerformLayout()
        CType(Me.orgResLst, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents RightPanel As System.Windows.Forms.Panel
    Friend WithEvents btnPublish As RentaRia.ButtonExt
    Friend WithEvents btnRename As RentaRia.ButtonExt
    Friend WithEvents btnReplace As RentaRia.ButtonExt
    Friend WithEvents btnAppend As RentaRia.ButtonExt
    Friend WithEvents btnRemove As RentaRia.ButtonExt
    Friend WithEvents btnNew As RentaRia.ButtonExt
    Friend WithEvents btnCancel As RentaRia.ButtonExt
    Friend WithEvents btnOpen As RentaRia.ButtonExt
    Friend WithEvents orgResLst As RentaRia.DataGridViewExt
    Friend WithEvents colName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCrTme As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCnt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPms As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnClear As RentaRia.ButtonExt
End Class
