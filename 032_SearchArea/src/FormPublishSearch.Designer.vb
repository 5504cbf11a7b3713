<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPublishSearch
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPublishSearch))
        Me.lstOrgUsrLst = New Common.Controls.SipExtendedView
        Me.colUsrNme = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colPreNme = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colCmp = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colPms = New Common.Controls.SipDropDownColumn
        Me.btnShowUsr = New LngSelect.LocalisedControls.SipSimpleButton
        CType(Me.lstOrgUsrLst, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnShowUsr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lstOrgUsrLst
        '
        Me.lstOrgUsrLst.AllowUserToAddRows = False
        Me.lstOrgUsrLst.AllowUserToDeleteRows = False
        Me.lstOrgUsrLst.AllowUserToResizeRows = False
        Me.lstOrgUsrLst.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstOrgUsrLst.AutoResizeCols = True
        Me.lstOrgUsrLst.BackgroundColor = System.Drawing.Color.White
        Me.lstOrgUsrLst.BorderColor = System.Drawing.Color.Gray
        Me.lstOrgUsrLst.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstOrgUsrLst.ColorGradientSelection = True
        Me.lstOrgUsrLst.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.lstOrgUsrLst.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colUsrNme, Me.colName, Me.colPreNme, Me.colCmp, Me.colPms})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.lstOrgUsrLst.DefaultCellStyle = DataGridViewCellStyle1
        Me.lstOrgUsrLst.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.lstOrgUsrLst.GridColor = System.Drawing.Color.White
        Me.lstOrgUsrLst.Location = New System.Drawing.Point(0, 44)
        Me.lstOrgUsrLst.Name = "lstOrgUsrLst"
        Me.lstOrgUsrLst.ResizeColumn = 0
        Me.lstOrgUsrLst.RowHeadersVisible = False
        Me.lstOrgUsrLst.RowHeight = 20
        Me.lstOrgUsrLst.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.lstOrgUsrLst.ScrollPosition = 0
        Me.lstOrgUsrLst.SelectedKeys = CType(resources.GetObject("lstOrgUsrLst.SelectedKeys"), System.Collections.ArrayList)
        Me.lstOrgUsrLst.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.lstOrgUsrLst.ShowSubText = False
        Me.lstOrgUsrLst.Size = New System.Drawing.Size(643, 187)
        Me.lstOrgUsrLst.SubTextEndColumn = 0
        Me.lstOrgUsrLst.SubTextHeight = 0
        Me.lstOrgUsrLst.SubTextMultiline = False
        Me.lstOrgUsrLst.SubTextPositionY = 0
        Me.lstOrgUsrLst.SubTextStartColumn = 0
        Me.lstOrgUsrLst.TabIndex = 2
        Me.lstOrgUsrLst.VariantRowMarking = False
        '
        'colUsrNme
        '
        Me.colUsrNme.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colUsrNme.HeaderText = "1649"
        Me.colUsrNme.Name = "colUsrNme"
        '
        'colName
        '
        Me.colName.HeaderText = "1480"
        Me.colName.Name = "colName"
        '
        'colPreNme
        '
        Me.colPreNme.HeaderText = "1481"
        Me.colPreNme.Name = "colPreNme"
        '
        'colCmp
        '
        Me.colCmp.HeaderText = "1714"
        Me.colCmp.Name = "colCmp"
        '
        'colPms
        '
        Me.colPms.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.colPms.HeaderText = "1051"
        Me.colPms.Name = "colPms"
        Me.colPms.ReadOnlyForeColor = System.Drawing.Color.Gray
        '
        'btnShowUsr
        '
        Me.btnShowUsr.AllowDrag = False
        Me.btnShowUsr.BackColor = System.Drawing.SystemColors.Control
        Me.btnShowUsr.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnShowUsr.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnShowUsr.ButtonText = "2675"
        Me.btnShowUsr.Checked = False
        Me.btnShowUsr.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnShowUsr.DrawEdge = True
        Me.btnShowUsr.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnShowUsr.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnShowUsr.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnShowUsr.GlowEnabled = False
        Me.btnShowUsr.Image = Nothing
        Me.btnShowUsr.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.Left
        Me.btnShowUsr.LngId = CType(2675, Long)
        Me.btnShowUsr.Location = New System.Drawing.Point(14, 12)
        Me.btnShowUsr.Margin = New System.Windows.Forms.Padding(5, 3, 5, 3)
        Me.btnShowUsr.Name = "btnShowUsr"
        Me.btnShowUsr.PaintBorder = True
        Me.btnShowUsr.ShowFocus = True
        Me.btnShowUsr.Size = New System.Drawing.Size(130, 23)
        Me.btnShowUsr.TabIndex = 3
        Me.btnShowUsr.Text = ""
        Me.btnShowUsr.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.Left
        Me.btnShowUsr.ToolTip = ""
        Me.btnShowUsr.UseFixedBackColor = False
        '
        'FormPublishSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(643, 234)
        Me.Controls.Add(Me.btnShowUsr)
        Me.Controls.Add(Me.lstOrgUsrLst)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "FormPublishSearch"
        Me.Text = "Publish Search"
        CType(Me.lstOrgUsrLst, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnShowUsr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstOrgUsrLst As Common.Controls.SipExtendedView
    Friend WithEvents colUsrNme As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPreNme As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCmp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPms As Common.Controls.SipDropDownColumn
    Friend WithEvents btnShowUsr As LngSelect.LocalisedControls.SipSimpleButton
End Class
