<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPublishResearch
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
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewRow2 As RentaRia.DataGridViewRowExt = New RentaRia.DataGridViewRowExt()
        Me.lstOrgUsrLst = New RentaRia.DataGridViewExt()
        Me.colUsrNme = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPreNme = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCmp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPms = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.colOwner = New System.Windows.Forms.DataGridViewCheckBoxColumn()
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
        Me.lstOrgUsrLst.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colUsrNme, Me.colName, Me.colPreNme, Me.colCmp, Me.colPms, Me.colOwner})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.lstOrgUsrLst.DefaultCellStyle = DataGridViewCellStyle2
        Me.lstOrgUsrLst.Dock = System.Windows.Forms.DockStyle.Top
        Me.lstOrgUsrLst.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.lstOrgUsrLst.GridColor = System.Drawing.Color.White
        Me.lstOrgUsrLst.Location = New System.Drawing.Point(0, 0)
        Me.lstOrgUsrLst.Name = "lstOrgUsrLst"
        Me.lstOrgUsrLst.RowHeadersVisible = False
        DataGridViewRow2.Height = 28
        DataGridViewRow2.Key = -1
        Me.lstOrgUsrLst.RowTemplate = DataGridViewRow2
        Me.lstOrgUsrLst.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.lstOrgUsrLst.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.lstOrgUsrLst.Size = New System.Drawing.Size(643, 237)
        Me.lstOrgUsrLst.TabIndex = 2
        '
        'colUsrNme
        '
        Me.colUsrNme.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colUsrNme.HeaderText = "User name"
        Me.colUsrNme.Name = "colUsrNme"
        '
        'colName
        '
        Me.colName.HeaderText = "Name"
        Me.colName.Name = "colName"
        '
        'colPreNme
        '
        Me.colPreNme.HeaderText = "Vorname"
        Me.colPreNme.Name = "colPreNme"
        '
        'colCmp
        '
        Me.colCmp.HeaderText = "Company"
        Me.colCmp.Name = "colCmp"
        '
        'colPms
        '
        Me.colPms.HeaderText = "Permission"
        Me.colPms.Name = "colPms"
        '
        'colOwner
        '
        Me.colOwner.HeaderText = "Owner"
        Me.colOwner.Name = "colOwner"
        '
        'btnShowUsr
        '
        Me.btnShowUsr.AutoSize = True
        Me.btnShowUsr.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnShowUsr.BackColor = System.Drawing.SystemColors.Control
        Me.btnShowUsr.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnShowUsr.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnShowUsr.Location = New System.Drawing.Point(5, 3)
        Me.btnShowUsr.Margin = New System.Windows.Forms.Padding(5, 3, 5, 3)
        Me.btnShowUsr.Name = "btnShowUsr"
        Me.btnShowUsr.Size = New System.Drawing.Size(154, 30)
        Me.btnShowUsr.TabIndex = 3
        Me.btnShowUsr.Text = "User auswählen"
        Me.btnShowUsr.UseVisualStyleBackColor = False
        '
        'btnOk
        '
        Me.btnOk.AutoSize = True
        Me.btnOk.BackColor = System.Drawing.Color.Transparent
        Me.btnOk.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOk.Location = New System.Drawing.Point(539, 3)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(101, 30)
        Me.btnOk.TabIndex = 13
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = False
        '
        'BottomPanel
        '
        Me.BottomPanel.AutoSize = True
        Me.BottomPanel.ColumnCount = 2
        Me.BottomPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.BottomPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.BottomPanel.Controls.Add(Me.btnShowUsr, 0, 0)
        Me.BottomPanel.Controls.Add(Me.btnOk, 1, 0)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Location = New System.Drawing.Point(0, 256)
        Me.BottomPanel.Name = "BottomPanel"
        Me.BottomPanel.RowCount = 1
        Me.BottomPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.BottomPanel.Size = New System.Drawing.Size(643, 36)
        Me.BottomPanel.TabIndex = 0
        '
        'FormPublishResearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(643, 292)
        Me.Controls.Add(Me.BottomPanel)
        Me.Controls.Add(Me.lstOrgUsrLst)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "FormPublishResearch"
        Me.Text = "Recherche veröffentlichen"
        CType(Me.lstOrgUsrLst, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BottomPanel.ResumeLayout(False)
        Me.BottomPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstOrgUsrLst As RentaRia.DataGridViewExt
    Friend WithEvents BottomPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnShowUsr As RentaRia.ButtonExt
    Friend WithEvents btnOk As RentaRia.ButtonExt
    Friend WithEvents colUsrNme As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPreNme As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCmp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPms As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colOwner As System.Windows.Forms.DataGridViewCheckBoxColumn
End Class
