<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FormPublicSegmentSearch_Unused
    Inherits System.Windows.Forms.Form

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
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPublicSegmentSearch_Unused))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ctrlSearchList = New RentaRia.DataGridViewExt()
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLMod = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.ctrlSearchList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ctrlSearchList
        '
        Me.ctrlSearchList.AllowUserToAddRows = False
        Me.ctrlSearchList.AllowUserToDeleteRows = False
        Me.ctrlSearchList.AllowUserToResizeRows = False
        Me.ctrlSearchList.BackgroundColor = System.Drawing.Color.White
        Me.ctrlSearchList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ctrlSearchList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ctrlSearchList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colName, Me.colLMod})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ctrlSearchList.DefaultCellStyle = DataGridViewCellStyle1
        Me.ctrlSearchList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrlSearchList.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ctrlSearchList.GridColor = System.Drawing.Color.White
        Me.ctrlSearchList.Location = New System.Drawing.Point(0, 0)
        Me.ctrlSearchList.MultiSelect = False
        Me.ctrlSearchList.Name = "ctrlSearchList"
        Me.ctrlSearchList.RowHeadersVisible = False
        Me.ctrlSearchList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ctrlSearchList.Size = New System.Drawing.Size(449, 237)
        Me.ctrlSearchList.TabIndex = 0
        '
        'colName
        '
        Me.colName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colName.HeaderText = "Name"
        Me.colName.Name = "colName"
        '
        'colLMod
        '
        Me.colLMod.HeaderText = "last modified"
        Me.colLMod.Name = "colLMod"
        Me.colLMod.Width = 110
        '
        'FormPublicSegmentSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(449, 237)
        Me.Controls.Add(Me.ctrlSearchList)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormPublicSegmentSearch"
        Me.ShowInTaskbar = False
        Me.Text = "Search"
        CType(Me.ctrlSearchList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ctrlSearchList As RentaRia.DataGridViewExt
    Friend WithEvents colName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLMod As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
