<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormUserList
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormUserList))
        Me.lstUsr = New Common.Controls.SipExtendedView()
        Me.colChk = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colUsrNme = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPreNme = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNme = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEmail = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblFilter = New LngSelect.LocalisedControls.Label()
        Me.txtFilter = New Common.Controls.SipFlatTextBox()
        Me.btnCancel = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.btnOk = New LngSelect.LocalisedControls.SipSimpleButton()
        CType(Me.lstUsr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnOk, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lstUsr
        '
        Me.lstUsr.AllowUserToAddRows = False
        Me.lstUsr.AllowUserToDeleteRows = False
        Me.lstUsr.AllowUserToResizeRows = False
        Me.lstUsr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lstUsr.AutoResizeCols = True
        Me.lstUsr.BackgroundColor = System.Drawing.Color.White
        Me.lstUsr.BorderColor = System.Drawing.Color.Gray
        Me.lstUsr.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstUsr.ColorGradientSelection = True
        Me.lstUsr.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.lstUsr.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colChk, Me.colUsrNme, Me.colPreNme, Me.colNme, Me.colEmail})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.lstUsr.DefaultCellStyle = DataGridViewCellStyle1
        Me.lstUsr.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.lstUsr.GridColor = System.Drawing.Color.White
        Me.lstUsr.Location = New System.Drawing.Point(14, 65)
        Me.lstUsr.Name = "lstUsr"
        Me.lstUsr.ResizeColumn = 4
        Me.lstUsr.RowHeadersVisible = False
        Me.lstUsr.RowHeight = 20
        Me.lstUsr.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.lstUsr.ScrollPosition = 0
        Me.lstUsr.SelectedKeys = CType(resources.GetObject("lstUsr.SelectedKeys"), System.Collections.ArrayList)
        Me.lstUsr.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.lstUsr.ShowSubText = False
        Me.lstUsr.Size = New System.Drawing.Size(558, 324)
        Me.lstUsr.SubTextEndColumn = 0
        Me.lstUsr.SubTextHeight = 0
        Me.lstUsr.SubTextMultiline = False
        Me.lstUsr.SubTextPositionY = 0
        Me.lstUsr.SubTextStartColumn = 0
        Me.lstUsr.TabIndex = 0
        Me.lstUsr.VariantRowMarking = False
        '
        'colChk
        '
        Me.colChk.HeaderText = ""
        Me.colChk.Name = "colChk"
        Me.colChk.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colChk.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colChk.Width = 20
        '
        'colUsrNme
        '
        Me.colUsrNme.HeaderText = "User"
        Me.colUsrNme.Name = "colUsrNme"
        '
        'colPreNme
        '
        Me.colPreNme.HeaderText = "Prename"
        Me.colPreNme.Name = "colPreNme"
        '
        'colNme
        '
        Me.colNme.HeaderText = "Name"
        Me.colNme.Name = "colNme"
        '
        'colEmail
        '
        Me.colEmail.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colEmail.HeaderText = "E-Mail"
        Me.colEmail.Name = "colEmail"
        '
        'lblFilter
        '
        Me.lblFilter.AutoSize = True
        Me.lblFilter.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblFilter.LngId = 7072
        Me.lblFilter.Location = New System.Drawing.Point(14, 23)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(40, 13)
        Me.lblFilter.TabIndex = 1
        Me.lblFilter.Text = "Filter:"
        '
        'txtFilter
        '
        Me.txtFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFilter.AutomatikScrollManagment = True
        Me.txtFilter.AutoUpdateLinks = True
        Me.txtFilter.BackColor = System.Drawing.SystemColors.Window
        Me.txtFilter.BorderColor = System.Drawing.Color.Gray
        Me.txtFilter.DetectUrls = True
        Me.txtFilter.DrawBorder = True
        Me.txtFilter.HideSelection = False
        Me.txtFilter.Location = New System.Drawing.Point(14, 39)
        Me.txtFilter.Multiline = True
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.ReadOnly = False
        Me.txtFilter.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fnil\fcharset0 Verdana;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\viewkind4\uc1\pard\f0\fs17\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.txtFilter.ScrollBars = Common.Controls.SipFlatTextBox.SipScrollBars.None
        Me.txtFilter.ScrollPosition = 0
        Me.txtFilter.SelectedRtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031\uc1 }" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.txtFilter.SelectedText = ""
        Me.txtFilter.SelectionBackColor = System.Drawing.Color.White
        Me.txtFilter.SelectionColor = System.Drawing.Color.Black
        Me.txtFilter.SelectionFont = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFilter.SelectionLength = 0
        Me.txtFilter.SelectionStart = 0
        Me.txtFilter.SimpleSearchEnabled = False
        Me.txtFilter.Size = New System.Drawing.Size(558, 20)
        Me.txtFilter.TabIndex = 2
        Me.txtFilter.TextBoxWhiteBorder = 3
        '
        'btnCancel
        '
        Me.btnCancel.AllowDrag = False
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnCancel.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnCancel.ButtonText = "Cancel"
        Me.btnCancel.Checked = False
        Me.btnCancel.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnCancel.DrawEdge = True
        Me.btnCancel.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnCancel.FixedMStat = Common.Controls.Constants.MouseState.down
        Me.btnCancel.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.GlowEnabled = False
        Me.btnCancel.Image = Nothing
        Me.btnCancel.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnCancel.LngId = 0
        Me.btnCancel.Location = New System.Drawing.Point(310, 404)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.PaintBorder = True
        Me.btnCancel.ShowFocus = True
        Me.btnCancel.Size = New System.Drawing.Size(119, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.btnCancel.ToolTip = ""
        Me.btnCancel.UseFixedBackColor = False
        '
        'btnOk
        '
        Me.btnOk.AllowDrag = False
        Me.btnOk.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnOk.BackColor = System.Drawing.Color.Transparent
        Me.btnOk.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnOk.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnOk.ButtonText = "OK"
        Me.btnOk.Checked = False
        Me.btnOk.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnOk.DrawEdge = True
        Me.btnOk.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnOk.FixedMStat = Common.Controls.Constants.MouseState.down
        Me.btnOk.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOk.GlowEnabled = False
        Me.btnOk.Image = Nothing
        Me.btnOk.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnOk.LngId = 122
        Me.btnOk.Location = New System.Drawing.Point(166, 404)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.PaintBorder = True
        Me.btnOk.ShowFocus = True
        Me.btnOk.Size = New System.Drawing.Size(119, 23)
        Me.btnOk.TabIndex = 4
        Me.btnOk.Text = "OK"
        Me.btnOk.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.btnOk.ToolTip = ""
        Me.btnOk.UseFixedBackColor = False
        '
        'FormUserList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(587, 439)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.txtFilter)
        Me.Controls.Add(Me.lblFilter)
        Me.Controls.Add(Me.lstUsr)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "FormUserList"
        Me.Text = "Select User"
        CType(Me.lstUsr, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnOk, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstUsr As Common.Controls.SipExtendedView
    Friend WithEvents lblFilter As LngSelect.LocalisedControls.Label
    Friend WithEvents txtFilter As Common.Controls.SipFlatTextBox
    Friend WithEvents btnCancel As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents btnOk As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents colChk As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colUsrNme As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPreNme As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNme As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colEmail As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
