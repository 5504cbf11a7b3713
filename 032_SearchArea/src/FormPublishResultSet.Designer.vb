<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPublishResultSet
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
        Dim DataGridViewRow1 As RentaRia.DataGridViewRowExt = New RentaRia.DataGridViewRowExt()
        Me.lstOrgUsrLst = New RentaRia.DataGridViewExt()
        Me.colUsrNme = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPreNme = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCmp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPms = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.btnShowUsr = New RentaRia.ButtonExt()
        Me.btnOk = New RentaRia.ButtonExt()
        Me.BottomPanel = New System.Windows.Forms.TableLayoutPanel()
        CType(Me.lstOrgUsrLst, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BottomPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstOrgUsrLst
        '
        Me.lstOrgUsrLst.AllowUserToAddRows = False
        Me.lstOrgUsrLst.AllowUserToDeleteRows = False
        Me.lstOrgUsrLst.AllowUserToResizeRows = False
        Me.lstOrgUsrLst.BackgroundColor = System.Drawing.Color.White
        Me.lstOrgUsrLst.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstOrgUsrLst.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        Me.lstOrgUsrLst.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.lstOrgUsrLst.ColumnHeadersDefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.lstOrgUsrLst.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colUsrNme, Me.colName, Me.colPreNme, Me.colCmp, Me.colPms})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.lstOrgUsrLst.DefaultCellStyle = DataGridViewCellStyle1
        Me.lstOrgUsrLst.Dock = System.Windows.Forms.DockStyle.Top
        Me.lstOrgUsrLst.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.lstOrgUsrLst.GridColor = System.Drawing.Color.White
        Me.lstOrgUsrLst.Location = New System.Drawing.Point(5, 5)
        Me.lstOrgUsrLst.Name = "lstOrgUsrLst"
        Me.lstOrgUsrLst.RowHeadersVisible = False
        DataGridViewRow1.Height = 28
        DataGridViewRow1.Key = CType(-1, Long)
        DataGridViewRow1.UniqueKey = Nothing
        Me.lstOrgUsrLst.RowTemplate = DataGridViewRow1
        Me.lstOrgUsrLst.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.lstOrgUsrLst.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.lstOrgUsrLst.Size = New System.Drawing.Size(614, 189)
        Me.lstOrgUsrLst.TabIndex = 1
        '
        'colUsrNme
        '
        Me.colUsrNme.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colUsrNme.Name = "colUsrNme"
        '
        'colName
        '
        Me.colName.Name = "colName"
        '
        'colPreNme
        '
        Me.colPreNme.Name = "colPreNme"
        '
        'colCmp
        '
        Me.colCmp.Name = "colCmp"
        '
        'colPms
        '
        Me.colPms.HeaderText = "Permission"
        Me.colPms.Name = "colPms"
        '
        'btnShowUsr
        '
        Me.btnShowUsr.BackColor = System.Drawing.SystemColors.Control
        Me.btnShowUsr.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnShowUsr.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnShowUsr.Location = New System.Drawing.Point(3, 3)
        Me.btnShowUsr.Name = "btnShowUsr"
        Me.btnShowUsr.Size = New System.Drawing.Size(130, 30)
        Me.btnShowUsr.TabIndex = 4
        Me.btnShowUsr.Text = "Add User"
        Me.btnShowUsr.TooltipText = ""
        Me.btnShowUsr.UseVisualStyleBackColor = False
        '
        'btnOk
        '
        Me.btnOk.AutoSize = True
        Me.btnOk.BackColor = System.Drawing.Color.Transparent
        Me.btnOk.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOk.Location = New System.Drawing.Point(496, 3)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(115, 30)
        Me.btnOk.TabIndex = 13
        Me.btnOk.Text = "OK"
        Me.btnOk.TooltipText = ""
        Me.btnOk.UseVisualStyleBackColor = False
        '
        'BottomPanel
        '
        Me.BottomPanel.ColumnCount = 2
        Me.BottomPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.BottomPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.BottomPanel.Controls.Add(Me.btnShowUsr, 0, 0)
        Me.BottomPanel.Controls.Add(Me.btnOk, 1, 0)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Location = New System.Drawing.Point(5, 200)
        Me.BottomPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.BottomPanel.Name = "BottomPanel"
        Me.BottomPanel.RowCount = 1
        Me.BottomPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.BottomPanel.Size = New System.Drawing.Size(614, 35)
        Me.BottomPanel.TabIndex = 0
        '
        'FormPublishResultSet_DownloadArea
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 240)
        Me.Controls.Add(Me.lstOrgUsrLst)
        Me.Controls.Add(Me.BottomPanel)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormPublishResultSet_DownloadArea"
        Me.Padding = New System.Windows.Forms.Padding(5)
        Me.Text = "Publish Result Set"
        CType(Me.lstOrgUsrLst, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BottomPanel.ResumeLayout(False)
        Me.BottomPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstOrgUsrLst As RentaRia.DataGridViewExt
    Friend WithEvents colUsrNme As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPreNme As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCmp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPms As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents btnShowUsr As RentaRia.ButtonExt
    Friend WithEvents btnOk As RentaRia.ButtonExt
    Friend WithEvents BottomPanel As System.Windows.Forms.TableLayoutPanel
End Class
