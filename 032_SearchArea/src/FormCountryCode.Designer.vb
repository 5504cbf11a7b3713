<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCountryCode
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCountryCode))
        Me.lstCC = New Common.Controls.SipExtendedView()
        Me.cc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.lstCC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lstCC
        '
        Me.lstCC.AllowUserToAddRows = False
        Me.lstCC.AllowUserToDeleteRows = False
        Me.lstCC.AllowUserToResizeRows = False
        Me.lstCC.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lstCC.AutoResizeCols = True
        Me.lstCC.BackgroundColor = System.Drawing.Color.White
        Me.lstCC.BorderColor = System.Drawing.Color.Gray
        Me.lstCC.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstCC.ColorGradientSelection = True
        Me.lstCC.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.lstCC.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.cc, Me.cty})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.lstCC.DefaultCellStyle = DataGridViewCellStyle1
        Me.lstCC.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.lstCC.GridColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lstCC.Location = New System.Drawing.Point(14, 12)
        Me.lstCC.Name = "lstCC"
        Me.lstCC.ResizeColumn = 1
        Me.lstCC.RowHeadersVisible = False
        Me.lstCC.RowHeight = 20
        Me.lstCC.ScrollPosition = 0
        Me.lstCC.SelectedKeys = CType(resources.GetObject("lstCC.SelectedKeys"), System.Collections.ArrayList)
        Me.lstCC.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.lstCC.ShowSubText = False
        Me.lstCC.Size = New System.Drawing.Size(331, 381)
        Me.lstCC.SubTextEndColumn = 0
        Me.lstCC.SubTextHeight = 0
        Me.lstCC.SubTextMultiline = False
        Me.lstCC.SubTextPositionY = 0
        Me.lstCC.SubTextStartColumn = 0
        Me.lstCC.TabIndex = 1
        Me.lstCC.VariantRowMarking = False
        '
        'cc
        '
        Me.cc.HeaderText = "CC"
        Me.cc.Name = "cc"
        Me.cc.Width = 31
        '
        'cty
        '
        Me.cty.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.cty.Name = "cty"
        '
        'FormCountryCode
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(359, 405)
        Me.Controls.Add(Me.lstCC)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimumSize = New System.Drawing.Size(375, 441)
        Me.Name = "FormCountryCode"
        Me.Text = "FormCountryCode"
        CType(Me.lstCC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstCC As Common.Controls.SipExtendedView
    Friend WithEvents cc As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cty As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
