<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPDFProgress
	Inherits RentaRia.InavBaseForm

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
		Me.prgDownload = New System.Windows.Forms.ProgressBar()
		Me.btnCancel = New System.Windows.Forms.Button()
		Me.lblMessage = New System.Windows.Forms.Label()
		Me.LabelCount = New System.Windows.Forms.Label()
		Me.txtFolderSelected = New System.Windows.Forms.TextBox()
		Me.btnBrowse = New System.Windows.Forms.Button()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.btnOK = New System.Windows.Forms.Button()
		Me.chkOpenPDF = New RentaRia.CheckboxExt()
		Me.chkOpenFolder = New RentaRia.CheckboxExt()
		Me.SuspendLayout()
		'
		'prgDownload
		'
		Me.prgDownload.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.prgDownload.Location = New System.Drawing.Point(7, 68)
		Me.prgDownload.Name = "prgDownload"
		Me.prgDownload.Size = New System.Drawing.Size(386, 20)
		Me.prgDownload.TabIndex = 0
		'
		'btnCancel
		'
		Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.btnCancel.Location = New System.Drawing.Point(306, 119)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(90, 25)
		Me.btnCancel.TabIndex = 1
		Me.btnCancel.Text = "Schließen"
		'
		'lblMessage
		'
		Me.lblMessage.AutoSize = True
		Me.lblMessage.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(183, Byte), Integer))
		Me.lblMessage.Location = New System.Drawing.Point(7, 93)
		Me.lblMessage.Name = "lblMessage"
		Me.lblMessage.Size = New System.Drawing.Size(56, 13)
		Me.lblMessage.TabIndex = 5
		Me.lblMessage.Text = "Nachricht:"
		'
		'LabelCount
		'
		Me.LabelCount.AutoSize = True
		Me.LabelCount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(183, Byte), Integer))
		Me.LabelCount.Location = New System.Drawing.Point(7, 50)
		Me.LabelCount.Name = "LabelCount"
		Me.LabelCount.Size = New System.Drawing.Size(38, 13)
		Me.LabelCount.TabIndex = 6
		Me.LabelCount.Text = "Count:"
		'
		'txtFolderSelected
		'
		Me.txtFolderSelected.Location = New System.Drawing.Point(7, 25)
		Me.txtFolderSelected.Name = "txtFolderSelected"
		Me.txtFolderSelected.Size = New System.Drawing.Size(361, 20)
		Me.txtFolderSelected.TabIndex = 7
		'
		'btnBrowse
		'
		Me.btnBrowse.Location = New System.Drawing.Point(369, 24)
		Me.btnBrowse.Name = "btnBrowse"
		Me.btnBrowse.Size = New System.Drawing.Size(27, 21)
		Me.btnBrowse.TabIndex = 8
		Me.btnBrowse.Text = "..."
		Me.btnBrowse.UseVisualStyleBackColor = True
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(183, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(7, 7)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(97, 13)
		Me.Label1.TabIndex = 9
		Me.Label1.Text = "Export PDF files to:"
		'
		'btnOK
		'
		Me.btnOK.Location = New System.Drawing.Point(210, 119)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.Size = New System.Drawing.Size(90, 25)
		Me.btnOK.TabIndex = 10
		Me.btnOK.Text = "Ausführen"
		Me.btnOK.UseVisualStyleBackColor = True
		'
		'chkOpenPDF
		'
		Me.chkOpenPDF.AutoSize = True
		Me.chkOpenPDF.Location = New System.Drawing.Point(10, 124)
		Me.chkOpenPDF.Name = "chkOpenPDF"
		Me.chkOpenPDF.Size = New System.Drawing.Size(76, 17)
		Me.chkOpenPDF.TabIndex = 11
		Me.chkOpenPDF.Text = "Open PDF"
		Me.chkOpenPDF.UseVisualStyleBackColor = True
		'
		'chkOpenFolder
		'
		Me.chkOpenFolder.AutoSize = True
		Me.chkOpenFolder.Location = New System.Drawing.Point(99, 124)
		Me.chkOpenFolder.Name = "chkOpenFolder"
		Me.chkOpenFolder.Size = New System.Drawing.Size(84, 17)
		Me.chkOpenFolder.TabIndex = 12
		Me.chkOpenFolder.Text = "Open Folder"
		Me.chkOpenFolder.UseVisualStyleBackColor = True
		'
		'FormPDFProgress
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(405, 147)
		Me.Controls.Add(Me.chkOpenFolder)
		Me.Controls.Add(Me.chkOpenPDF)
		Me.Controls.Add(Me.btnOK)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.btnBrowse)
		Me.Controls.Add(Me.txtFolderSelected)
		Me.Controls.Add(Me.LabelCount)
		Me.Controls.Add(Me.lblMessage)
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.prgDownload)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FormPDFProgress"
		Me.RememberPosition = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "PDF Download"
		Me.ResumeLayout(False)
		Me.PerformLayout

End Sub
    Friend WithEvents prgDownload As System.Windows.Forms.ProgressBar
	Friend WithEvents btnCancel As System.Windows.Forms.Button
	Friend WithEvents lblMessage As System.Windows.Forms.Label
	Friend WithEvents LabelCount As System.Windows.Forms.Label
	Friend WithEvents txtFolderSelected As System.Windows.Forms.TextBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents btnBrowse As System.Windows.Forms.Button
	Friend WithEvents btnOK As System.Windows.Forms.Button
	Friend WithEvents chkOpenPDF As RentaRia.CheckboxExt
	Friend WithEvents chkOpenFolder As RentaRia.CheckboxExt

End Class
