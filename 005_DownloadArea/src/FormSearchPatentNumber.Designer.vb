<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSearchPatentNumber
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
		Me.btnCancel = New System.Windows.Forms.Button()
		Me.btnOk = New System.Windows.Forms.Button()
		Me.BottomPanel = New System.Windows.Forms.TableLayoutPanel()
		Me.btnClear = New System.Windows.Forms.Button()
		Me.btnHelp = New System.Windows.Forms.Button()
		Me.TabControl1 = New System.Windows.Forms.TabControl()
		Me.TabPage1 = New LngSelect.LocalisedControls.TabPage()
		Me.txtPatNo = New SearchArea.CleanRichTextBox()
		Me.TabPage2 = New LngSelect.LocalisedControls.TabPage()
		Me.lblSearchOptions = New System.Windows.Forms.Label()
		Me.cboSearchSelect = New RentaRia.ComboBoxExt()
		Me.txtDocNo = New System.Windows.Forms.TextBox()
		Me.txtCC = New System.Windows.Forms.TextBox()
		Me.lblDoc = New System.Windows.Forms.Label()
		Me.lblCC = New System.Windows.Forms.Label()
		Me.BottomPanel.SuspendLayout()
		Me.TabControl1.SuspendLayout()
		Me.TabPage1.SuspendLayout()
		Me.TabPage2.SuspendLayout()
		Me.SuspendLayout()
		'
		'btnCancel
		'
		Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
		Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Fill
		Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.btnCancel.Location = New System.Drawing.Point(291, 3)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(90, 23)
		Me.btnCancel.TabIndex = 5
		Me.btnCancel.Text = "Cancel"
		Me.btnCancel.UseVisualStyleBackColor = False
		'
		'btnOk
		'
		Me.btnOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
		Me.btnOk.Dock = System.Windows.Forms.DockStyle.Fill
		Me.btnOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.btnOk.Location = New System.Drawing.Point(195, 3)
		Me.btnOk.Name = "btnOk"
		Me.btnOk.Size = New System.Drawing.Size(90, 23)
		Me.btnOk.TabIndex = 4
		Me.btnOk.Text = "Ok"
		Me.btnOk.UseVisualStyleBackColor = False
		'
		'BottomPanel
		'
		Me.BottomPanel.ColumnCount = 4
		Me.BottomPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
		Me.BottomPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
		Me.BottomPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
		Me.BottomPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
		Me.BottomPanel.Controls.Add(Me.btnClear, 0, 0)
		Me.BottomPanel.Controls.Add(Me.btnHelp, 1, 0)
		Me.BottomPanel.Controls.Add(Me.btnOk, 2, 0)
		Me.BottomPanel.Controls.Add(Me.btnCancel, 3, 0)
		Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.BottomPanel.Location = New System.Drawing.Point(0, 353)
		Me.BottomPanel.Name = "BottomPanel"
		Me.BottomPanel.RowCount = 1
		Me.BottomPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.BottomPanel.Size = New System.Drawing.Size(384, 29)
		Me.BottomPanel.TabIndex = 8
		'
		'btnClear
		'
		Me.btnClear.Dock = System.Windows.Forms.DockStyle.Fill
		Me.btnClear.Location = New System.Drawing.Point(3, 3)
		Me.btnClear.Name = "btnClear"
		Me.btnClear.Size = New System.Drawing.Size(90, 23)
		Me.btnClear.TabIndex = 14
		Me.btnClear.Text = "Clear"
		Me.btnClear.UseVisualStyleBackColor = True
		'
		'btnHelp
		'
		Me.btnHelp.Dock = System.Windows.Forms.DockStyle.Fill
		Me.btnHelp.ForeColor = System.Drawing.SystemColors.HotTrack
		Me.btnHelp.Location = New System.Drawing.Point(99, 3)
		Me.btnHelp.Name = "btnHelp"
		Me.btnHelp.Size = New System.Drawing.Size(90, 23)
		Me.btnHelp.TabIndex = 13
		Me.btnHelp.Text = "?"
		Me.btnHelp.UseVisualStyleBackColor = True
		'
		'TabControl1
		'
		Me.TabControl1.Controls.Add(Me.TabPage1)
		Me.TabControl1.Controls.Add(Me.TabPage2)
		Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TabControl1.Location = New System.Drawing.Point(0, 0)
		Me.TabControl1.Name = "TabControl1"
		Me.TabControl1.SelectedIndex = 0
		Me.TabControl1.Size = New System.Drawing.Size(384, 353)
		Me.TabControl1.TabIndex = 10
		'
		'TabPage1
		'
		Me.TabPage1.Controls.Add(Me.txtPatNo)
		Me.TabPage1.Font = New System.Drawing.Font("Verdana", 8.25!)
		Me.TabPage1.LngId = 0
		Me.TabPage1.Location = New System.Drawing.Point(4, 22)
		Me.TabPage1.Name = "TabPage1"
		Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
		Me.TabPage1.Size = New System.Drawing.Size(376, 327)
		Me.TabPage1.TabIndex = 0
		Me.TabPage1.Text = "Simple"
		Me.TabPage1.UseVisualStyleBackColor = True
		'
		'txtPatNo
		'
		Me.txtPatNo.AutomatikScrollManagment = True
		Me.txtPatNo.AutoUpdateLinks = True
		Me.txtPatNo.BackColor = System.Drawing.SystemColors.Window
		Me.txtPatNo.BorderColor = System.Drawing.Color.Gray
		Me.txtPatNo.DetectUrls = True
		Me.txtPatNo.Dock = System.Windows.Forms.DockStyle.Fill
		Me.txtPatNo.DrawBorder = True
		Me.txtPatNo.HideSelection = False
		Me.txtPatNo.Location = New System.Drawing.Point(3, 3)
		Me.txtPatNo.Multiline = True
		Me.txtPatNo.Name = "txtPatNo"
		Me.txtPatNo.ReadOnly = False
		Me.txtPatNo.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fnil\fcharset0 Verdana;}" & _
	"}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\viewkind4\uc1\pard\f0\fs17\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
		Me.txtPatNo.ScrollBars = Common.Controls.SipFlatTextBox.SipScrollBars.Both
		Me.txtPatNo.ScrollEnabled = True
		Me.txtPatNo.ScrollPosition = 0
		Me.txtPatNo.SelectedRtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031\uc1 }" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
		Me.txtPatNo.SelectedText = ""
		Me.txtPatNo.SelectionBackColor = System.Drawing.Color.White
		Me.txtPatNo.SelectionColor = System.Drawing.Color.Black
		Me.txtPatNo.SelectionFont = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtPatNo.SelectionLength = 0
		Me.txtPatNo.SelectionStart = 0
		Me.txtPatNo.SimpleSearchEnabled = False
		Me.txtPatNo.Size = New System.Drawing.Size(370, 321)
		Me.txtPatNo.TabIndex = 9
		Me.txtPatNo.TextBoxWhiteBorder = CType(3, Long)
		Me.txtPatNo.TextChangeEventActive = True
		Me.txtPatNo.ZoomFactor = 1.0!
		'
		'TabPage2
		'
		Me.TabPage2.Controls.Add(Me.lblSearchOptions)
		Me.TabPage2.Controls.Add(Me.cboSearchSelect)
		Me.TabPage2.Controls.Add(Me.txtDocNo)
		Me.TabPage2.Controls.Add(Me.txtCC)
		Me.TabPage2.Controls.Add(Me.lblDoc)
		Me.TabPage2.Controls.Add(Me.lblCC)
		Me.TabPage2.Font = New System.Drawing.Font("Verdana", 8.25!)
		Me.TabPage2.LngId = 0
		Me.TabPage2.Location = New System.Drawing.Point(4, 22)
		Me.TabPage2.Name = "TabPage2"
		Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
		Me.TabPage2.Size = New System.Drawing.Size(376, 327)
		Me.TabPage2.TabIndex = 1
		Me.TabPage2.Text = "Extended"
		Me.TabPage2.UseVisualStyleBackColor = True
		'
		'lblSearchOptions
		'
		Me.lblSearchOptions.AutoSize = True
		Me.lblSearchOptions.Location = New System.Drawing.Point(22, 88)
		Me.lblSearchOptions.Name = "lblSearchOptions"
		Me.lblSearchOptions.Size = New System.Drawing.Size(50, 13)
		Me.lblSearchOptions.TabIndex = 5
		Me.lblSearchOptions.Text = "Options"
		'
		'cboSearchSelect
		'
		Me.cboSearchSelect.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cboSearchSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboSearchSelect.ItemHeight = 13
		Me.cboSearchSelect.Location = New System.Drawing.Point(22, 105)
		Me.cboSearchSelect.MinimumSize = New System.Drawing.Size(23, 0)
		Me.cboSearchSelect.Name = "cboSearchSelect"
		Me.cboSearchSelect.SelectedKey = CType(-1, Long)
		Me.cboSearchSelect.Size = New System.Drawing.Size(332, 21)
		Me.cboSearchSelect.TabIndex = 4
		'
		'txtDocNo
		'
		Me.txtDocNo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtDocNo.Location = New System.Drawing.Point(62, 37)
		Me.txtDocNo.Name = "txtDocNo"
		Me.txtDocNo.Size = New System.Drawing.Size(292, 21)
		Me.txtDocNo.TabIndex = 3
		'
		'txtCC
		'
		Me.txtCC.Location = New System.Drawing.Point(22, 37)
		Me.txtCC.Name = "txtCC"
		Me.txtCC.Size = New System.Drawing.Size(32, 21)
		Me.txtCC.TabIndex = 2
		'
		'lblDoc
		'
		Me.lblDoc.AutoSize = True
		Me.lblDoc.Location = New System.Drawing.Point(62, 21)
		Me.lblDoc.Name = "lblDoc"
		Me.lblDoc.Size = New System.Drawing.Size(114, 13)
		Me.lblDoc.TabIndex = 1
		Me.lblDoc.Text = "Document Number"
		'
		'lblCC
		'
		Me.lblCC.AutoSize = True
		Me.lblCC.Location = New System.Drawing.Point(22, 21)
		Me.lblCC.Name = "lblCC"
		Me.lblCC.Size = New System.Drawing.Size(25, 13)
		Me.lblCC.TabIndex = 0
		Me.lblCC.Text = "CC"
		'
		'FormSearchPatentNumber
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(384, 382)
		Me.Controls.Add(Me.TabControl1)
		Me.Controls.Add(Me.BottomPanel)
		Me.DoNotUnloadOnClose = True
		Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(400, 420)
		Me.Name = "FormSearchPatentNumber"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Search Patent Number"
		Me.BottomPanel.ResumeLayout(False)
		Me.TabControl1.ResumeLayout(False)
		Me.TabPage1.ResumeLayout(False)
		Me.TabPage2.ResumeLayout(False)
		Me.TabPage2.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents btnCancel As System.Windows.Forms.Button
	Friend WithEvents btnOk As System.Windows.Forms.Button
	Friend WithEvents BottomPanel As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
	Friend WithEvents TabPage1 As LngSelect.LocalisedControls.TabPage
	Friend WithEvents txtPatNo As SearchArea.CleanRichTextBox
	Friend WithEvents TabPage2 As LngSelect.LocalisedControls.TabPage
	Friend WithEvents lblSearchOptions As System.Windows.Forms.Label
	Friend WithEvents cboSearchSelect As RentaRia.ComboBoxExt
	Friend WithEvents txtDocNo As System.Windows.Forms.TextBox
	Friend WithEvents txtCC As System.Windows.Forms.TextBox
	Friend WithEvents lblDoc As System.Windows.Forms.Label
	Friend WithEvents lblCC As System.Windows.Forms.Label
	Friend WithEvents btnHelp As System.Windows.Forms.Button
	Friend WithEvents btnClear As System.Windows.Forms.Button
End Class
