<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormExcelEvalImport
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lstEvalImport = New Common.Controls.SipExtendedView()
        Me.clmnDocNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmnCmt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmnFlagIco = New Common.Controls.SipImageColumn()
        Me.clmnStat = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmnStatId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmnMemId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmnDocId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        CType(Me.lstEvalImport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lstEvalImport
        '
        Me.lstEvalImport.AllowUserToAddRows = False
        Me.lstEvalImport.AllowUserToDeleteRows = False
        Me.lstEvalImport.AllowUserToResizeRows = False
        Me.lstEvalImport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lstEvalImport.BackgroundColor = System.Drawing.Color.White
        Me.lstEvalImport.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstEvalImport.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.clmnDocNo, Me.clmnCmt, Me.clmnFlagIco, Me.clmnStat, Me.clmnStatId, Me.clmnMemId, Me.clmnDocId})
        Me.lstEvalImport.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.lstEvalImport.Location = New System.Drawing.Point(12, 12)
        Me.lstEvalImport.Name = "lstEvalImport"
        Me.lstEvalImport.RowHeadersVisible = False
        Me.lstEvalImport.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.lstEvalImport.Size = New System.Drawing.Size(560, 300)
        Me.lstEvalImport.TabIndex = 0
        '
        'clmnDocNo
        '
        Me.clmnDocNo.HeaderText = "Document"
        Me.clmnDocNo.Name = "clmnDocNo"
        Me.clmnDocNo.Width = 130
        '
        'clmnCmt
        '
        Me.clmnCmt.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.clmnCmt.HeaderText = "Comment"
        Me.clmnCmt.Name = "clmnCmt"
        '
        'clmnFlagIco
        '
        Me.clmnFlagIco.HeaderText = ""
        Me.clmnFlagIco.Name = "clmnFlagIco"
        Me.clmnFlagIco.Width = 24
        '
        'clmnStat
        '
        Me.clmnStat.HeaderText = "Status"
        Me.clmnStat.Name = "clmnStat"
        Me.clmnStat.Width = 110
        '
        'clmnStatId
        '
        Me.clmnStatId.Name = "clmnStatId"
        Me.clmnStatId.Visible = False
        '
        'clmnMemId
        '
        Me.clmnMemId.Name = "clmnMemId"
        Me.clmnMemId.Visible = False
        '
        'clmnDocId
        '
        Me.clmnDocId.Name = "clmnDocId"
        Me.clmnDocId.Visible = False
        '
        'btnImport
        '
        Me.btnImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImport.Location = New System.Drawing.Point(416, 322)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(75, 23)
        Me.btnImport.TabIndex = 1
        Me.btnImport.Text = "Import"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(497, 322)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        '
        'FormExcelEvalImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(584, 357)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.lstEvalImport)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "FormExcelEvalImport"
        Me.ShowIcon = False
        Me.Text = "Excel Import"
        CType(Me.lstEvalImport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstEvalImport As Common.Controls.SipExtendedView
    Friend WithEvents clmnDocNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmnCmt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmnFlagIco As Common.Controls.SipImageColumn
    Friend WithEvents clmnStat As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmnStatId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmnMemId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmnDocId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
