<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportSubDialog_FamilySelectionForm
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExportSubDialog_FamilySelectionForm))
        Me.cmsSelectAllOfFamily = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AllPatentsOfPatentFamily = New System.Windows.Forms.ToolStripMenuItem()
        Me.FamilyViewCtrl1 = New FamilyView.FamilyViewCtrl()
        Me.btnClearAll = New RentaRia.ButtonExt()
        Me.btnReset = New RentaRia.ButtonExt()
        Me.lblSelection = New RentaRia.LabelExt()
        Me.btnSelAll = New RentaRia.ButtonExt()
        Me.btnShowAll = New RentaRia.ButtonExt()
        Me.btnCancel = New RentaRia.ButtonExt()
        Me.btnOK = New RentaRia.ButtonExt()
        Me.TopPanel = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnSelectionAssistant = New RentaRia.ButtonExt()
        Me.cmdPatNoSelect = New RentaRia.ButtonExt()
        Me.btnFamMem = New RentaRia.ButtonExt()
        Me.cmsSelectAllOfFamily.SuspendLayout()
        Me.TopPanel.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmsSelectAllOfFamily
        '
        Me.cmsSelectAllOfFamily.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cmsSelectAllOfFamily.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AllPatentsOfPatentFamily})
        Me.cmsSelectAllOfFamily.Name = "cmsRepresentative"
        Me.cmsSelectAllOfFamily.Size = New System.Drawing.Size(68, 26)
        '
        'AllPatentsOfPatentFamily
        '
        Me.AllPatentsOfPatentFamily.Name = "AllPatentsOfPatentFamily"
        Me.AllPatentsOfPatentFamily.Size = New System.Drawing.Size(67, 22)
        '
        'FamilyViewCtrl1
        '
        Me.FamilyViewCtrl1.BackColor = System.Drawing.SystemColors.Window
        Me.FamilyViewCtrl1.Location = New System.Drawing.Point(14, 8)
        Me.FamilyViewCtrl1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FamilyViewCtrl1.Name = "FamilyViewCtrl1"
        Me.FamilyViewCtrl1.ShowFiled = False
        Me.FamilyViewCtrl1.ShowPublished = False
        Me.FamilyViewCtrl1.ShowTitle = False
        Me.FamilyViewCtrl1.Size = New System.Drawing.Size(196, 46)
        Me.FamilyViewCtrl1.TabIndex = 0
        '
        'btnClearAll
        '
        Me.btnClearAll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnClearAll.Location = New System.Drawing.Point(80, 3)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.ReadState = RentaRia.FdReadstate.Normal
        Me.btnClearAll.Size = New System.Drawing.Size(167, 19)
        Me.btnClearAll.TabIndex = 22
        Me.btnClearAll.Text = "Alles verwerfen"
        Me.btnClearAll.TooltipText = ""
        Me.btnClearAll.UseVisualStyleBackColor = True
        '
        'btnReset
        '
        Me.btnReset.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnReset.Location = New System.Drawing.Point(253, 3)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.ReadState = RentaRia.FdReadstate.Normal
        Me.btnReset.Size = New System.Drawing.Size(167, 19)
        Me.btnReset.TabIndex = 25
        Me.btnReset.Text = "Zurückset..."
        Me.btnReset.TooltipText = ""
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'lblSelection
        '
        Me.lblSelection.AutoSize = True
        Me.lblSelection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSelection.Location = New System.Drawing.Point(3, 5)
        Me.lblSelection.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.lblSelection.Name = "lblSelection"
        Me.lblSelection.Size = New System.Drawing.Size(71, 13)
        Me.lblSelection.TabIndex = 26
        Me.lblSelection.Text = "Aus..."
        Me.lblSelection.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnSelAll
        '
        Me.btnSelAll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSelAll.Location = New System.Drawing.Point(426, 3)
        Me.btnSelAll.Name = "btnSelAll"
        Me.btnSelAll.ReadState = RentaRia.FdReadstate.Normal
        Me.btnSelAll.Size = New System.Drawing.Size(167, 19)
        Me.btnSelAll.TabIndex = 27
        Me.btnSelAll.Text = "Alle ausw..."
        Me.btnSelAll.TooltipText = ""
        Me.btnSelAll.UseVisualStyleBackColor = True
        '
        'btnShowAll
        '
        Me.btnShowAll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnShowAll.Location = New System.Drawing.Point(599, 3)
        Me.btnShowAll.Name = "btnShowAll"
        Me.btnShowAll.ReadState = RentaRia.FdReadstate.Normal
        Me.btnShowAll.Size = New System.Drawing.Size(168, 19)
        Me.btnShowAll.TabIndex = 23
        Me.btnShowAll.Text = "Alle anzei..."
        Me.btnShowAll.TooltipText = ""
        Me.btnShowAll.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCancel.Location = New System.Drawing.Point(599, 67)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.ReadState = RentaRia.FdReadstate.Normal
        Me.btnCancel.Size = New System.Drawing.Size(168, 19)
        Me.btnCancel.TabIndex = 26
        Me.btnCancel.Text = "Abbrechen"
        Me.btnCancel.TooltipText = ""
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnOK.Location = New System.Drawing.Point(426, 67)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.ReadState = RentaRia.FdReadstate.Normal
        Me.btnOK.Size = New System.Drawing.Size(167, 19)
        Me.btnOK.TabIndex = 16
        Me.btnOK.Text = "OK"
        Me.btnOK.TooltipText = ""
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'TopPanel
        '
        Me.TopPanel.AutoScroll = True
        Me.TopPanel.Controls.Add(Me.FamilyViewCtrl1)
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopPanel.Name = "TopPanel"
        Me.TopPanel.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.TopPanel.Size = New System.Drawing.Size(770, 100)
        Me.TopPanel.TabIndex = 1
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 5
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 22.5!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 22.5!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 22.5!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 22.5!))
        Me.TableLayoutPanel3.Controls.Add(Me.lblSelection, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btnClearAll, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btnReset, 2, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btnSelAll, 3, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btnShowAll, 4, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btnSelectionAssistant, 1, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.cmdPatNoSelect, 2, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.btnFamMem, 3, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.btnOK, 3, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.btnCancel, 4, 2)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 116)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 3
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.3!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.3!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.3!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(770, 96)
        Me.TableLayoutPanel3.TabIndex = 27
        '
        'btnSelectionAssistant
        '
        Me.btnSelectionAssistant.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSelectionAssistant.Location = New System.Drawing.Point(80, 35)
        Me.btnSelectionAssistant.Name = "btnSelectionAssistant"
        Me.btnSelectionAssistant.ReadState = RentaRia.FdReadstate.Normal
        Me.btnSelectionAssistant.Size = New System.Drawing.Size(167, 19)
        Me.btnSelectionAssistant.TabIndex = 26
        Me.btnSelectionAssistant.Text = "Auswahl Hilfe"
        Me.btnSelectionAssistant.TooltipText = ""
        Me.btnSelectionAssistant.UseVisualStyleBackColor = True
        '
        'cmdPatNoSelect
        '
        Me.cmdPatNoSelect.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdPatNoSelect.Location = New System.Drawing.Point(253, 35)
        Me.cmdPatNoSelect.Name = "cmdPatNoSelect"
        Me.cmdPatNoSelect.ReadState = RentaRia.FdReadstate.Normal
        Me.cmdPatNoSelect.Size = New System.Drawing.Size(167, 19)
        Me.cmdPatNoSelect.TabIndex = 27
        Me.cmdPatNoSelect.Text = "Patentnumme..."
        Me.cmdPatNoSelect.TooltipText = ""
        Me.cmdPatNoSelect.UseVisualStyleBackColor = True
        '
        'btnFamMem
        '
        Me.btnFamMem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnFamMem.Location = New System.Drawing.Point(426, 35)
        Me.btnFamMem.Name = "btnFamMem"
        Me.btnFamMem.ReadState = RentaRia.FdReadstate.Normal
        Me.btnFamMem.Size = New System.Drawing.Size(167, 19)
        Me.btnFamMem.TabIndex = 22
        Me.btnFamMem.Text = "Fam. Mitglied"
        Me.btnFamMem.TooltipText = ""
        Me.btnFamMem.UseVisualStyleBackColor = True
        '
        'ExportSubDialog_FamilySelectionForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(770, 212)
        Me.Controls.Add(Me.TopPanel)
        Me.Controls.Add(Me.TableLayoutPanel3)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MaximumSize = New System.Drawing.Size(1500, 1200)
        Me.MinimumSize = New System.Drawing.Size(750, 250)
        Me.Name = "ExportSubDialog_FamilySelectionForm"
        Me.Text = "Familienmitglieder auswählen"
        Me.cmsSelectAllOfFamily.ResumeLayout(False)
        Me.TopPanel.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmsSelectAllOfFamily As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents FamilyViewCtrl1 As FamilyView.FamilyViewCtrl
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents AllPatentsOfPatentFamily As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdPatNoSelect As RentaRia.ButtonExt
    Friend WithEvents btnSelAll As RentaRia.ButtonExt
    Friend WithEvents btnSelectionAssistant As RentaRia.ButtonExt
    Friend WithEvents btnFamMem As RentaRia.ButtonExt
    Friend WithEvents btnOK As RentaRia.ButtonExt
    Friend WithEvents btnShowAll As RentaRia.ButtonExt
    Friend WithEvents btnClearAll As RentaRia.ButtonExt
    Friend WithEvents btnReset As RentaRia.ButtonExt
    Friend WithEvents btnCancel As RentaRia.ButtonExt
    Friend WithEvents lblSelection As RentaRia.LabelExt
End Class
