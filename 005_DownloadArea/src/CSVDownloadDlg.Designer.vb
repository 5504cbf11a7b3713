<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CSVDownloadDlg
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CSVDownloadDlg))
        Me.btnCompleteDownload = New RentaRia.ButtonExt
        Me.btnCancel = New RentaRia.ButtonExt
        Me.LabelQuestion = New RentaRia.LabelExt
        Me.btnSelectionDownload = New RentaRia.ButtonExt
        Me.optSemicolon = New RentaRia.RadioButtonExt
        Me.optComma = New RentaRia.RadioButtonExt
        Me.optLink = New RentaRia.CheckboxExt
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.lblSeparator = New RentaRia.LabelExt
        Me.chkCCDocnoKd = New RentaRia.CheckboxExt
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCompleteDownload
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.btnCompleteDownload, 3)
        Me.btnCompleteDownload.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCompleteDownload.Image = CType(resources.GetObject("btnCompleteDownload.Image"), System.Drawing.Image)
        Me.btnCompleteDownload.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCompleteDownload.Location = New System.Drawing.Point(3, 111)
        Me.btnCompleteDownload.Name = "btnCompleteDownload"
        Me.btnCompleteDownload.ReadState = 0
        Me.btnCompleteDownload.Size = New System.Drawing.Size(428, 30)
        Me.btnCompleteDownload.TabIndex = 0
        Me.btnCompleteDownload.Text = "Aktuelles Ergebnis komplett herunterladen:"
        Me.btnCompleteDownload.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCompleteDownload.TooltipText = ""
        Me.btnCompleteDownload.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(3, 177)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.ReadState = 0
        Me.btnCancel.Size = New System.Drawing.Size(114, 30)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCancel.TooltipText = ""
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'LabelQuestion
        '
        Me.LabelQuestion.AutoSize = True
        Me.TableLayoutPanel1.SetColumnSpan(Me.LabelQuestion, 3)
        Me.LabelQuestion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelQuestion.Location = New System.Drawing.Point(3, 3)
        Me.LabelQuestion.Margin = New System.Windows.Forms.Padding(3)
        Me.LabelQuestion.Name = "LabelQuestion"
        Me.LabelQuestion.Size = New System.Drawing.Size(428, 13)
        Me.LabelQuestion.TabIndex = 2
        Me.LabelQuestion.Text = "Bitte wählen Sie das Trennzeichen und Patente zum Herunterladen aus."
        '
        'btnSelectionDownload
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.btnSelectionDownload, 3)
        Me.btnSelectionDownload.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSelectionDownload.Image = CType(resources.GetObject("btnSelectionDownload.Image"), System.Drawing.Image)
        Me.btnSelectionDownload.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSelectionDownload.Location = New System.Drawing.Point(3, 144)
        Me.btnSelectionDownload.Name = "btnSelectionDownload"
        Me.btnSelectionDownload.ReadState = 0
        Me.btnSelectionDownload.Size = New System.Drawing.Size(428, 30)
        Me.btnSelectionDownload.TabIndex = 3
        Me.btnSelectionDownload.Text = "Ausgewählte Patente:"
        Me.btnSelectionDownload.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSelectionDownload.TooltipText = ""
        Me.btnSelectionDownload.UseVisualStyleBackColor = True
        '
        'optSemicolon
        '
        Me.optSemicolon.AutoSize = True
        Me.optSemicolon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.optSemicolon.Location = New System.Drawing.Point(10, 84)
        Me.optSemicolon.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.optSemicolon.Name = "optSemicolon"
        Me.optSemicolon.Size = New System.Drawing.Size(107, 19)
        Me.optSemicolon.TabIndex = 5
        Me.optSemicolon.TabStop = True
        Me.optSemicolon.Text = "Semikolon"
        Me.optSemicolon.UseVisualStyleBackColor = True
        '
        'optComma
        '
        Me.optComma.AutoSize = True
        Me.optComma.Dock = System.Windows.Forms.DockStyle.Fill
        Me.optComma.Location = New System.Drawing.Point(123, 84)
        Me.optComma.Name = "optComma"
        Me.optComma.Size = New System.Drawing.Size(114, 19)
        Me.optComma.TabIndex = 6
        Me.optComma.TabStop = True
        Me.optComma.Text = "Komma"
        Me.optComma.UseVisualStyleBackColor = True
        '
        'optLink
        '
        Me.optLink.AutoSize = True
        Me.optLink.Location = New System.Drawing.Point(243, 84)
        Me.optLink.Name = "optLink"
        Me.optLink.Size = New System.Drawing.Size(92, 17)
        Me.optLink.TabIndex = 7
        Me.optLink.Text = "Use excel link"
        Me.optLink.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 194.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.LabelQuestion, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSeparator, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.btnCompleteDownload, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.btnSelectionDownload, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.btnCancel, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.optComma, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.optSemicolon, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.optLink, 2, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.chkCCDocnoKd, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 7
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 13.1579!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 13.1579!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 13.1579!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 13.1579!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 15.78947!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 15.78947!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 15.78947!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(434, 212)
        Me.TableLayoutPanel1.TabIndex = 8
        '
        'lblSeparator
        '
        Me.lblSeparator.AutoSize = True
        Me.lblSeparator.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblSeparator.Location = New System.Drawing.Point(3, 68)
        Me.lblSeparator.Name = "lblSeparator"
        Me.lblSeparator.Size = New System.Drawing.Size(114, 13)
        Me.lblSeparator.TabIndex = 4
        Me.lblSeparator.Text = "Trennzeichen:"
        '
        'chkCCDocnoKd
        '
        Me.chkCCDocnoKd.AutoSize = True
        Me.TableLayoutPanel1.SetColumnSpan(Me.chkCCDocnoKd, 3)
        Me.chkCCDocnoKd.Location = New System.Drawing.Point(10, 30)
        Me.chkCCDocnoKd.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.chkCCDocnoKd.Name = "chkCCDocnoKd"
        Me.chkCCDocnoKd.Size = New System.Drawing.Size(177, 17)
        Me.chkCCDocnoKd.TabIndex = 7
        Me.chkCCDocnoKd.Text = "List of document numbers (*.txt)"
        Me.chkCCDocnoKd.UseVisualStyleBackColor = True
        '
        'CSVDownloadDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(434, 212)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CSVDownloadDlg"
        Me.ShowInTaskbar = False
        Me.Text = "CSV-Download"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCompleteDownload As RentaRia.ButtonExt
    Friend WithEvents btnCancel As RentaRia.ButtonExt
    Friend WithEvents LabelQuestion As RentaRia.LabelExt
    Friend WithEvents btnSelectionDownload As RentaRia.ButtonExt
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents optComma As RentaRia.RadioButtonExt
    Friend WithEvents optSemicolon As RentaRia.RadioButtonExt
    Friend WithEvents optLink As RentaRia.CheckboxExt
    Friend WithEvents lblSeparator As RentaRia.LabelExt
    Friend WithEvents chkCCDocnoKd As RentaRia.CheckboxExt
End Class
