<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormResultSet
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType (FormResultSet))
        Me.btnCancel = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.lstResLst = New Common.Controls.SipExtendedView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnOK = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colChk = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCrTme = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCnt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPms = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.btnCancel,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.lstResLst,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.btnOK,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'btnCancel
        '
        Me.btnCancel.AllowDrag = false
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnCancel.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnCancel.ButtonText = "24"
        Me.btnCancel.Checked = false
        Me.btnCancel.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnCancel.DrawEdge = true
        Me.btnCancel.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnCancel.FixedMStat = Common.Controls.Constants.MouseState.None
        Me.btnCancel.Font = New System.Drawing.Font("Verdana", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.btnCancel.GlowEnabled = false
        Me.btnCancel.Image = Nothing
        Me.btnCancel.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.Left
        Me.btnCancel.LngId = 24
        Me.btnCancel.Location = New System.Drawing.Point(607, 220)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.PaintBorder = true
        Me.btnCancel.ShowFocus = true
        Me.btnCancel.Size = New System.Drawing.Size(87, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Abbrechen"
        Me.btnCancel.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.btnCancel.ToolTip = ""
        Me.btnCancel.UseFixedBackColor = false
        '
        'lstResLst
        '
        Me.lstResLst.AllowUserToAddRows = false
        Me.lstResLst.AllowUserToDeleteRows = false
        Me.lstResLst.AllowUserToResizeRows = false
        Me.lstResLst.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.lstResLst.AutoResizeCols = true
        Me.lstResLst.BackgroundColor = System.Drawing.Color.White
        Me.lstResLst.BorderColor = System.Drawing.Color.Gray
        Me.lstResLst.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstResLst.ColorGradientSelection = true
        Me.lstResLst.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.lstResLst.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colChk, Me.colName, Me.colCrTme, Me.colCnt, Me.colPms})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.lstResLst.DefaultCellStyle = DataGridViewCellStyle1
        Me.lstResLst.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.lstResLst.GridColor = System.Drawing.Color.White
        Me.lstResLst.Location = New System.Drawing.Point(12, 12)
        Me.lstResLst.MultiSelect = false
        Me.lstResLst.Name = "lstResLst"
        Me.lstResLst.ResizeColumn = 1
        Me.lstResLst.RowHeadersVisible = false
        Me.lstResLst.RowHeight = 25
        Me.lstResLst.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.lstResLst.ScrollPosition = 0
        Me.lstResLst.SelectedKeys = CType(resources.GetObject("lstResLst.SelectedKeys"),System.Collections.ArrayList)
        Me.lstResLst.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.lstResLst.ShowSubText = false
        Me.lstResLst.Size = New System.Drawing.Size(682, 202)
        Me.lstResLst.SubTextEndColumn = 0
        Me.lstResLst.SubTextHeight = 0
        Me.lstResLst.SubTextMultiline = false
        Me.lstResLst.SubTextPositionY = 0
        Me.lstResLst.SubTextStartColumn = 0
        Me.lstResLst.TabIndex = 4
        Me.lstResLst.VariantRowMarking = false
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "842"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Width = 200
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "1478"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = true
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "1050"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        '
        'btnOK
        '
        Me.btnOK.AllowDrag = false
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnOK.BackColor = System.Drawing.Color.Transparent
        Me.btnOK.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnOK.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnOK.ButtonText = "OK"
        Me.btnOK.Checked = false
        Me.btnOK.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnOK.DrawEdge = true
        Me.btnOK.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnOK.FixedMStat = Common.Controls.Constants.MouseState.None
        Me.btnOK.Font = New System.Drawing.Font("Verdana", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.btnOK.GlowEnabled = false
        Me.btnOK.Image = Nothing
        Me.btnOK.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.Left
        Me.btnOK.LngId = 2631
        Me.btnOK.Location = New System.Drawing.Point(432, 220)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.PaintBorder = true
        Me.btnOK.ShowFocus = true
        Me.btnOK.Size = New System.Drawing.Size(169, 23)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "Zur Suche hinzufügen"
        Me.btnOK.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.btnOK.ToolTip = ""
        Me.btnOK.UseFixedBackColor = false
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "1051"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = true
        '
        'colChk
        '
        Me.colChk.HeaderText = ""
        Me.colChk.Name = "colChk"
        Me.colChk.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colChk.Width = 25
        '
        'colName
        '
        Me.colName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colName.HeaderText = "842"
        Me.colName.Name = "colName"
        '
        'colCrTme
        '
        Me.colCrTme.HeaderText = "1478"
        Me.colCrTme.Name = "colCrTme"
        Me.colCrTme.Width = 150
        '
        'colCnt
        '
        Me.colCnt.HeaderText = "1050"
        Me.colCnt.Name = "colCnt"
        '
        'colPms
        '
        Me.colPms.HeaderText = "1051"
        Me.colPms.Name = "colPms"
        '
        'FormResultSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(706, 254)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lstResLst)
        Me.Controls.Add(Me.btnOK)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.MinimumSize = New System.Drawing.Size(722, 292)
        Me.Name = "FormResultSet"
        CType(Me.btnCancel,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.lstResLst,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.btnOK,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents btnCancel As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents lstResLst As Common.Controls.SipExtendedView
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnOK As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colChk As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCrTme As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCnt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPms As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
