<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InsightScopePatFamDialog
    Inherits DownloadArea.ResizableForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Me.Menu1 = New System.Windows.Forms.MenuStrip()
    Me.MnuOptionen = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuOptSetup = New System.Windows.Forms.ToolStripMenuItem()
    Me.TSMIStpShowCharts = New System.Windows.Forms.ToolStripMenuItem()
    Me.TSMIStpShowPie = New System.Windows.Forms.ToolStripMenuItem()
    Me.TSMIStpShowBar = New System.Windows.Forms.ToolStripMenuItem()
    Me.TSMIStpTotalNumbers = New System.Windows.Forms.ToolStripMenuItem()
    Me.TSMIStpFilterToolbar = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
    Me.appPublNumber = New System.Windows.Forms.ToolStripMenuItem()
    Me.appPriorNumber = New System.Windows.Forms.ToolStripMenuItem()
    Me.priorYear = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
    Me.LenderNumber = New System.Windows.Forms.ToolStripMenuItem()
    Me.OriAppNumber = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
    Me.ccFilterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.TsrViewInTree = New System.Windows.Forms.ToolStripMenuItem()
    Me.ShowMoreDetails = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolboxBar = New System.Windows.Forms.ToolStrip()
    Me.TsbTag = New System.Windows.Forms.ToolStripButton()
    Me.TsbUndoTag = New System.Windows.Forms.ToolStripButton()
    Me.TsbMerge = New System.Windows.Forms.ToolStripButton()
    Me.TsbAutoSort = New System.Windows.Forms.ToolStripComboBox()
    Me.TsbDividByFamily = New System.Windows.Forms.ToolStripButton()
    Me.TsbDividByCountry = New System.Windows.Forms.ToolStripButton()
    Me.btnTst = New System.Windows.Forms.ToolStripButton()
    Me.TsbFullMerge = New System.Windows.Forms.ToolStripButton()
    Me.TsbSelectAll = New System.Windows.Forms.ToolStripButton()
    Me.TsbDeTag = New System.Windows.Forms.ToolStripButton()
    Me.ContentPane = New System.Windows.Forms.SplitContainer()
    Me.ElementHost1 = New System.Windows.Forms.Integration.ElementHost()
    Me.InsightScope1 = New DownloadArea.InsightScope()
    Me.TabControl = New System.Windows.Forms.TabControl()
    Me.TpPatent = New System.Windows.Forms.TabPage()
    Me.PnlSearchForm = New System.Windows.Forms.Panel()
    Me.statusBar = New System.Windows.Forms.ToolStrip()
    Me.TslStatusInfo3 = New System.Windows.Forms.ToolStripStatusLabel()
    Me.TslStatusInfo2 = New System.Windows.Forms.ToolStripStatusLabel()
    Me.TslStatusInfo = New System.Windows.Forms.ToolStripStatusLabel()
    Me.FrmStatusBar = New System.Windows.Forms.Panel()
    Me.InsightScopeTreeCtrl1 = New DownloadArea.InsightScopeTreeCtrl()
    Me.Menu1.SuspendLayout()
    Me.ToolboxBar.SuspendLayout()
    Me.ContentPane.Panel1.SuspendLayout()
    Me.ContentPane.Panel2.SuspendLayout()
    Me.ContentPane.SuspendLayout()
    Me.TabControl.SuspendLayout()
    Me.TpPatent.SuspendLayout()
    Me.statusBar.SuspendLayout()
    Me.FrmStatusBar.SuspendLayout()
    Me.SuspendLayout()
    '
    'Menu1
    '
    Me.Menu1.CanOverflow = False
    Me.Menu1.ImageScalingSize = New System.Drawing.Size(20, 20)
    Me.Menu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuOptionen, Me.HelpToolStripMenuItem, Me.TsrViewInTree, Me.ShowMoreDetails})
    Me.Menu1.Location = New System.Drawing.Point(0, 0)
    Me.Menu1.Name = "Menu1"
    Me.Menu1.Stretch = False
    Me.Menu1.Size = New System.Drawing.Size(1016, 28)
    Me.Menu1.TabIndex = 2
    '
    'MnuOptionen
    '
    Me.MnuOptionen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuOptSetup, Me.TSMIStpShowCharts, Me.TSMIStpTotalNumbers, Me.TSMIStpFilterToolbar, Me.ToolStripSeparator1, Me.appPublNumber, Me.appPriorNumber, Me.priorYear, Me.ToolStripSeparator2, Me.LenderNumber, Me.OriAppNumber, Me.ToolStripSeparator3, Me.ccFilterToolStripMenuItem})
    Me.MnuOptionen.Name = "MnuOptionen"
    Me.MnuOptionen.Size = New System.Drawing.Size(83, 24)
    Me.MnuOptionen.Text = "Optionen"
    '
    'MnuOptSetup
    '
    Me.MnuOptSetup.Name = "MnuOptSetup"
    Me.MnuOptSetup.Size = New System.Drawing.Size(251, 26)
    Me.MnuOptSetup.Text = "Window Setup"
    '
    'TSMIStpShowCharts
    '
    Me.TSMIStpShowCharts.CheckOnClick = True
    Me.TSMIStpShowCharts.Name = "TSMIStpShowCharts"
    Me.TSMIStpShowCharts.Size = New System.Drawing.Size(251, 26)
    Me.TSMIStpShowCharts.Text = "Show Charts"
    '
    'TSMIStpShowPie
    '
    Me.TSMIStpShowPie.CheckOnClick = True
    Me.TSMIStpShowPie.Name = "TSMIStpShowPie"
    Me.TSMIStpShowPie.Size = New System.Drawing.Size(145, 22)
    Me.TSMIStpShowPie.Text = "Show Pie Charts"
    '
    'TSMIStpShowBar
    '
    Me.TSMIStpShowBar.CheckOnClick = True
    Me.TSMIStpShowBar.Name = "TSMIStpShowBar"
    Me.TSMIStpShowBar.Size = New System.Drawing.Size(145, 22)
    Me.TSMIStpShowBar.Text = "Show Bar Charts"
    '
    'TSMIStpTotalNumbers
    '
    Me.TSMIStpTotalNumbers.CheckOnClick = True
    Me.TSMIStpTotalNumbers.Name = "TSMIStpTotalNumbers"
    Me.TSMIStpTotalNumbers.Size = New System.Drawing.Size(251, 26)
    Me.TSMIStpTotalNumbers.Text = "Total Numbers"
    '
    'TSMIStpFilterToolbar
    '
    Me.TSMIStpFilterToolbar.CheckOnClick = True
    Me.TSMIStpFilterToolbar.Name = "TSMIStpFilterToolbar"
    Me.TSMIStpFilterToolbar.Size = New System.Drawing.Size(251, 26)
    Me.TSMIStpFilterToolbar.Text = "Filter Toolbar"
    '
    'ToolStripSeparator1
    '
    Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
    Me.ToolStripSeparator1.Size = New System.Drawing.Size(248, 6)
    '
    'appPublNumber
    '
    Me.appPublNumber.CheckOnClick = True
    Me.appPublNumber.Name = "appPublNumber"
    Me.appPublNumber.Size = New System.Drawing.Size(251, 26)
    Me.appPublNumber.Text = "Show Publ. numbers"
    '
    'appPriorNumber
    '
    Me.appPriorNumber.CheckOnClick = True
    Me.appPriorNumber.Name = "appPriorNumber"
    Me.appPriorNumber.Size = New System.Drawing.Size(251, 26)
    Me.appPriorNumber.Text = "Show priority number"
    '
    'priorYear
    '
    Me.priorYear.CheckOnClick = True
    Me.priorYear.Name = "priorYear"
    Me.priorYear.Size = New System.Drawing.Size(251, 26)
    Me.priorYear.Text = "Show year and number"
    '
    'ToolStripSeparator2
    '
    Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
    Me.ToolStripSeparator2.Size = New System.Drawing.Size(248, 6)
    '
    'LenderNumber
    '
    Me.LenderNumber.CheckOnClick = True
    Me.LenderNumber.Name = "LenderNumber"
    Me.LenderNumber.Size = New System.Drawing.Size(251, 26)
    Me.LenderNumber.Text = "Show Applicant"
    '
    'OriAppNumber
    '
    Me.OriAppNumber.CheckOnClick = True
    Me.OriAppNumber.Name = "OriAppNumber"
    Me.OriAppNumber.Size = New System.Drawing.Size(251, 26)
    Me.OriAppNumber.Text = "Original App. No."
    '
    'ToolStripSeparator3
    '
    Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
    Me.ToolStripSeparator3.Size = New System.Drawing.Size(248, 6)
    '
    'ccFilterToolStripMenuItem
    '
    Me.ccFilterToolStripMenuItem.CheckOnClick = True
    Me.ccFilterToolStripMenuItem.Name = "ccFilterToolStripMenuItem"
    Me.ccFilterToolStripMenuItem.Size = New System.Drawing.Size(251, 26)
    Me.ccFilterToolStripMenuItem.Text = "CountrycodeFilter"
    '
    'HelpToolStripMenuItem
    '
    Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
    Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(49, 24)
    Me.HelpToolStripMenuItem.Text = "Help"
    '
    'TsrViewInTree
    '
    Me.TsrViewInTree.CheckOnClick = True
    Me.TsrViewInTree.Name = "TsrViewInTree"
    Me.TsrViewInTree.Size = New System.Drawing.Size(121, 24)
    Me.TsrViewInTree.Text = "View in Tree"
    Me.TsrViewInTree.Visible = False
    '
    'ShowMoreDetails
    '
    Me.ShowMoreDetails.BackColor = System.Drawing.Color.White
    Me.ShowMoreDetails.CheckOnClick = True
    Me.ShowMoreDetails.ImageTransparentColor = System.Drawing.Color.LightGray
    Me.ShowMoreDetails.Name = "ShowMoreDetails"
    Me.ShowMoreDetails.ShowShortcutKeys = False
    Me.ShowMoreDetails.Size = New System.Drawing.Size(140, 24)
    Me.ShowMoreDetails.Text = "View more Details"
    '
    'ToolboxBar
    '
    Me.ToolboxBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
    Me.ToolboxBar.ImageScalingSize = New System.Drawing.Size(40, 40)
    Me.ToolboxBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsbTag, Me.TsbUndoTag, Me.TsbMerge, Me.TsbAutoSort, Me.TsbDividByFamily, Me.TsbDividByCountry, Me.btnTst, Me.TsbFullMerge, Me.TsbSelectAll, Me.TsbDeTag})
    Me.ToolboxBar.Location = New System.Drawing.Point(0, 28)
    Me.ToolboxBar.Name = "ToolboxBar"
    Me.ToolboxBar.Size = New System.Drawing.Size(1016, 47)
    Me.ToolboxBar.TabIndex = 5
    Me.ToolboxBar.Text = "ToolboxBar"
    '
    'TsbTag
    '
    Me.TsbTag.Image = Global.DownloadArea.My.Resources.Resources.tt_btn_tag
    Me.TsbTag.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TsbTag.Name = "TsbTag"
    Me.TsbTag.Size = New System.Drawing.Size(114, 44)
    Me.TsbTag.Text = "Tag Families"
    Me.TsbTag.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
    '
    'TsbUndoTag
    '
    Me.TsbUndoTag.Image = Global.DownloadArea.My.Resources.Resources.tt_btn_untag
    Me.TsbUndoTag.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TsbUndoTag.Name = "TsbUndoTag"
    Me.TsbUndoTag.Size = New System.Drawing.Size(120, 44)
    Me.TsbUndoTag.Text = "Unmark Families"
    Me.TsbUndoTag.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
    '
    'TsbMerge
    '
    Me.TsbMerge.Image = Global.DownloadArea.My.Resources.Resources.tt_btn_save
    Me.TsbMerge.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TsbMerge.Name = "TsbMerge"
    Me.TsbMerge.Size = New System.Drawing.Size(136, 44)
    Me.TsbMerge.Text = "Merge peers"
    Me.TsbMerge.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
    Me.TsbMerge.ToolTipText = "Save Result Bunch"
    '
    'TsbAutoSort
    '
    Me.TsbAutoSort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.TsbAutoSort.Name = "TsbAutoSort"
    Me.TsbAutoSort.Size = New System.Drawing.Size(150, 23)
    '
    'TsbDividByFamily
    '
    Me.TsbDividByFamily.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TsbDividByFamily.Name = "TsbDividByFamily"
    Me.TsbDividByFamily.Size = New System.Drawing.Size(127, 44)
    Me.TsbDividByFamily.Text = "Divide By Family"
    Me.TsbDividByFamily.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
    '
    'TsbDividByCountry
    '
    Me.TsbDividByCountry.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TsbDividByCountry.Name = "TsbDividByCountry"
    Me.TsbDividByCountry.Size = New System.Drawing.Size(134, 44)
    Me.TsbDividByCountry.Text = "Divide By Country"
    Me.TsbDividByCountry.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
    Me.TsbDividByCountry.Visible = False
    '
    'btnTst
    '
    Me.btnTst.AutoToolTip = False
    Me.btnTst.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.btnTst.Name = "btnTst"
    Me.btnTst.Size = New System.Drawing.Size(39, 44)
    Me.btnTst.Text = "TST"
    Me.btnTst.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
    Me.btnTst.Visible = False
    '
    'TsbFullMerge
    '
    Me.TsbFullMerge.Image = Global.DownloadArea.My.Resources.Resources.InsightScope_btn_fullmerge
    Me.TsbFullMerge.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TsbFullMerge.Name = "TsbFullMerge"
    Me.TsbFullMerge.Size = New System.Drawing.Size(135, 44)
    Me.TsbFullMerge.Text = "Merge Families"
    Me.TsbFullMerge.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
    '
    'TsbSelectAll
    '
    Me.TsbSelectAll.Image = Global.DownloadArea.My.Resources.Resources.InsightScope_btn_selectall1
    Me.TsbSelectAll.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TsbSelectAll.Name = "TsbSelectAll"
    Me.TsbSelectAll.Size = New System.Drawing.Size(101, 44)
    Me.TsbSelectAll.Text = "Select all"
    Me.TsbSelectAll.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
    '
    'TsbDeTag
    '
    Me.TsbDeTag.Image = Global.DownloadArea.My.Resources.Resources.tt_detag
    Me.TsbDeTag.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TsbDeTag.Name = "TsbDeTag"
    Me.TsbDeTag.Size = New System.Drawing.Size(110, 44)
    Me.TsbDeTag.Text = "De-Tagging"
    Me.TsbDeTag.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
    '
    'ContentPane
    '
    Me.ContentPane.BackColor = System.Drawing.SystemColors.AppWorkspace
    Me.ContentPane.Cursor = System.Windows.Forms.Cursors.HSplit
    Me.ContentPane.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ContentPane.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
    Me.ContentPane.IsSplitterFixed = True
    Me.ContentPane.Location = New System.Drawing.Point(0, 75)
    Me.ContentPane.Name = "ContentPane"
    Me.ContentPane.Orientation = System.Windows.Forms.Orientation.Horizontal
    '
    'ContentPane.Panel1
    '
    Me.ContentPane.Panel1.Controls.Add(Me.ElementHost1)
    Me.ContentPane.Panel1.Cursor = System.Windows.Forms.Cursors.Default
    '
    'ContentPane.Panel2
    '
    Me.ContentPane.Panel2.BackColor = System.Drawing.SystemColors.AppWorkspace
    Me.ContentPane.Panel2.Controls.Add(Me.TabControl)
    Me.ContentPane.Size = New System.Drawing.Size(1016, 670)
    Me.ContentPane.SplitterDistance = 0
    Me.ContentPane.SplitterWidth = 6
    Me.ContentPane.TabIndex = 6
    '
    'ElementHost1
    '
    Me.ElementHost1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ElementHost1.Location = New System.Drawing.Point(0, 0)
    Me.ElementHost1.Name = "ElementHost1"
    Me.ElementHost1.Size = New System.Drawing.Size(498, 100)
    Me.ElementHost1.TabIndex = 0
    Me.ElementHost1.Text = "ElementHost1"
    Me.ElementHost1.Child = Me.InsightScope1
    '
    'TabControl
    '
    Me.TabControl.Controls.Add(Me.TpPatent)
    Me.TabControl.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TabControl.Location = New System.Drawing.Point(0, 0)
    Me.TabControl.Name = "TabControl"
    Me.TabControl.SelectedIndex = 0
    Me.TabControl.Size = New System.Drawing.Size(1016, 664)
    Me.TabControl.TabIndex = 0
    '
    'TpPatent
    '
    Me.TpPatent.BackColor = System.Drawing.SystemColors.Control
    Me.TpPatent.Controls.Add(Me.PnlSearchForm)
    Me.TpPatent.Controls.Add(Me.statusBar)
    Me.TpPatent.Controls.Add(Me.FrmStatusBar)
    Me.TpPatent.Location = New System.Drawing.Point(4, 31)
    Me.TpPatent.Name = "TpPatent"
    Me.TpPatent.Size = New System.Drawing.Size(1008, 629)
    Me.TpPatent.TabIndex = 0
    '
    'PnlSearchForm
    '
    Me.PnlSearchForm.AutoScroll = True
    Me.PnlSearchForm.AutoSize = True
    Me.PnlSearchForm.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PnlSearchForm.Location = New System.Drawing.Point(0, 0)
    Me.PnlSearchForm.Name = "PnlSearchForm"
    Me.PnlSearchForm.Size = New System.Drawing.Size(1008, 584)
    Me.PnlSearchForm.TabIndex = 3
    '
    'statusBar
    '
    Me.statusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TslStatusInfo3, Me.TslStatusInfo2, Me.TslStatusInfo})
    Me.statusBar.Location = New System.Drawing.Point(0, 584)
    Me.statusBar.Name = "statusBar"
    Me.statusBar.Size = New System.Drawing.Size(1008, 25)
    Me.statusBar.TabIndex = 2
    Me.statusBar.Text = "ToolStrip1"
    '
    'TslStatusInfo3
    '
    Me.TslStatusInfo3.AutoSize = False
    Me.TslStatusInfo3.Name = "TslStatusInfo3"
    Me.TslStatusInfo3.Size = New System.Drawing.Size(110, 22)
    Me.TslStatusInfo3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'TslStatusInfo2
    '
    Me.TslStatusInfo2.Name = "TslStatusInfo2"
    Me.TslStatusInfo2.Size = New System.Drawing.Size(59, 22)
    Me.TslStatusInfo2.Text = "Status2"
    '
    'TslStatusInfo
    '
    Me.TslStatusInfo.Name = "TslStatusInfo"
    Me.TslStatusInfo.Size = New System.Drawing.Size(59, 22)
    Me.TslStatusInfo.Text = "Status1"
    '
    'FrmStatusBar
    '
    Me.FrmStatusBar.Controls.Add(Me.InsightScopeTreeCtrl1)
    Me.FrmStatusBar.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.FrmStatusBar.Location = New System.Drawing.Point(0, 584)
    Me.FrmStatusBar.Name = "FrmStatusBar"
    Me.FrmStatusBar.Size = New System.Drawing.Size(1008, 20)
    Me.FrmStatusBar.TabIndex = 5
    '
    'InsightScopeTreeCtrl1
    '
    Me.InsightScopeTreeCtrl1.AllowDrop = True
    Me.InsightScopeTreeCtrl1.BackColor = System.Drawing.Color.LightGray
    Me.InsightScopeTreeCtrl1.CurResultIndex = 0
    Me.InsightScopeTreeCtrl1.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.InsightScopeTreeCtrl1.Location = New System.Drawing.Point(0, 0)
    Me.InsightScopeTreeCtrl1.Name = "InsightScopeTreeCtrl1"
    Me.InsightScopeTreeCtrl1.Size = New System.Drawing.Size(1008, 20)
    Me.InsightScopeTreeCtrl1.TabIndex = 2
    '
    'InsightScopePatFamDialog
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(1016, 745)
    Me.Controls.Add(Me.ContentPane)
    Me.Controls.Add(Me.ToolboxBar)
    Me.Controls.Add(Me.Menu1)
    Me.Name = "InsightScopePatFamDialog"
    Me.ShowInTaskbar = False
    Me.TabText = "InsightScopePatFamDialog"
    Me.Text = "InsightScope Patent Family Analysis"
    Me.Menu1.ResumeLayout(False)
    Me.Menu1.PerformLayout()
    Me.ToolboxBar.ResumeLayout(False)
    Me.ToolboxBar.PerformLayout()
    Me.ContentPane.Panel1.ResumeLayout(False)
    Me.ContentPane.Panel2.ResumeLayout(False)
    Me.ContentPane.ResumeLayout(False)
    Me.TabControl.ResumeLayout(False)
    Me.TpPatent.ResumeLayout(False)
    Me.TpPatent.PerformLayout()
    Me.statusBar.ResumeLayout(False)
    Me.statusBar.PerformLayout()
    Me.FrmStatusBar.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Private WithEvents Menu1 As System.Windows.Forms.MenuStrip
  Protected WithEvents MnuOptionen As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents MnuOptSetup As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents TSMIStpShowPie As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents TSMIStpShowBar As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents TSMIStpTotalNumbers As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents TSMIStpFilterToolbar As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
  Private WithEvents appPublNumber As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents appPriorNumber As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents priorYear As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
  Private WithEvents LenderNumber As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents OriAppNumber As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
  Private WithEvents ccFilterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents TsrViewInTree As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents ShowMoreDetails As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents ToolboxBar As System.Windows.Forms.ToolStrip
  Private WithEvents TsbDividByFamily As System.Windows.Forms.ToolStripButton
  Private WithEvents TsbDividByCountry As System.Windows.Forms.ToolStripButton
  Private WithEvents btnTst As System.Windows.Forms.ToolStripButton
  Private WithEvents TsbTag As System.Windows.Forms.ToolStripButton
  Private WithEvents TsbUndoTag As System.Windows.Forms.ToolStripButton
  Private WithEvents TsbMerge As System.Windows.Forms.ToolStripButton
  Private WithEvents TsbAutoSort As System.Windows.Forms.ToolStripComboBox
  Private WithEvents TsbFullMerge As System.Windows.Forms.ToolStripButton
  Private WithEvents TsbSelectAll As System.Windows.Forms.ToolStripButton
  Private WithEvents TsbDeTag As System.Windows.Forms.ToolStripButton
  Private WithEvents ContentPane As System.Windows.Forms.SplitContainer
  Private WithEvents TabControl As System.Windows.Forms.TabControl
  Private WithEvents TpPatent As System.Windows.Forms.TabPage
  Private WithEvents PnlSearchForm As System.Windows.Forms.Panel
  Private WithEvents statusBar As System.Windows.Forms.ToolStrip
  Private WithEvents TslStatusInfo3 As System.Windows.Forms.ToolStripStatusLabel
  Private WithEvents TslStatusInfo2 As System.Windows.Forms.ToolStripStatusLabel
  Private WithEvents TslStatusInfo As System.Windows.Forms.ToolStripStatusLabel
  Private WithEvents FrmStatusBar As System.Windows.Forms.Panel
  Private WithEvents TSMIStpShowCharts As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents InsightScopeTreeCtrl1 As DownloadArea.InsightScopeTreeCtrl
  Private WithEvents ElementHost1 As System.Windows.Forms.Integration.ElementHost
  Public WithEvents InsightScope1 As DownloadArea.InsightScope
End Class
