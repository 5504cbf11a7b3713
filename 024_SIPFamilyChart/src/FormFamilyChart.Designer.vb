<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormFamilyChart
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormFamilyChart))
        Me.famDiag = New MindFusion.Diagramming.Diagram()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.sipBtnPrint = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.btnHelp = New Common.Controls.SipToolStripButtonControl()
        Me.sipBtnRefresh = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.chkShowLinks = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.sipBtnLck = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.sipBtnCreateNew = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.sipBtnZoomOut = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.SipToolStripButtonControl1 = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.sipShwLegendChk = New LngSelect.LocalisedControls.SipToolStripDropDownButtonControl()
        Me.sipBtnExport = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.SipToolStripButtonControl2 = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.sipBtnZoomIn = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.sipBtnCentre = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.famDiagView = New MindFusion.Diagramming.WinForms.DiagramView()
        Me.saveFile = New System.Windows.Forms.SaveFileDialog()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.lblLoading = New System.Windows.Forms.Label()
        Me.hostLoading = NewLoadingHost()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.sipBtnPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sipBtnRefresh, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkShowLinks, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sipBtnLck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sipBtnCreateNew, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sipBtnZoomOut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SipToolStripButtonControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sipShwLegendChk, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sipBtnExport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SipToolStripButtonControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sipBtnZoomIn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sipBtnCentre, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackgroundImage = My.Resources.bg
        Me.SplitContainer1.Panel1.Controls.Add(Me.sipBtnPrint)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnHelp)
        Me.SplitContainer1.Panel1.Controls.Add(Me.sipBtnRefresh)
        Me.SplitContainer1.Panel1.Controls.Add(Me.chkShowLinks)
        Me.SplitContainer1.Panel1.Controls.Add(Me.sipBtnLck)
        Me.SplitContainer1.Panel1.Controls.Add(Me.sipBtnCreateNew)
        Me.SplitContainer1.Panel1.Controls.Add(Me.sipBtnZoomOut)
        Me.SplitContainer1.Panel1.Controls.Add(Me.SipToolStripButtonControl1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.sipShwLegendChk)
        Me.SplitContainer1.Panel1.Controls.Add(Me.sipBtnExport)
        Me.SplitContainer1.Panel1.Controls.Add(Me.SipToolStripButtonControl2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.sipBtnZoomIn)
        Me.SplitContainer1.Panel1.Controls.Add(Me.sipBtnCentre)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.hostLoading)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblLoading)
        Me.SplitContainer1.Panel2.Controls.Add(Me.famDiagView)
        Me.SplitContainer1.Size = New System.Drawing.Size(1032, 623)
        Me.SplitContainer1.SplitterDistance = 25
        Me.SplitContainer1.SplitterWidth = 1
        Me.SplitContainer1.TabIndex = 6
        '
        'sipBtnPrint
        '
        Me.sipBtnPrint.AllowDrag = False
        Me.sipBtnPrint.BackColor = System.Drawing.SystemColors.Control
        Me.sipBtnPrint.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.sipBtnPrint.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.sipBtnPrint.ButtonText = "1928"
        Me.sipBtnPrint.Checked = False
        Me.sipBtnPrint.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.sipBtnPrint.DrawEdge = True
        Me.sipBtnPrint.FixedBackColor = System.Drawing.SystemColors.Control
        Me.sipBtnPrint.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.sipBtnPrint.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sipBtnPrint.GlowEnabled = False
        Me.sipBtnPrint.Image = My.Resources.printer
        Me.sipBtnPrint.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.right
        Me.sipBtnPrint.IsForToolStrip = True
        Me.sipBtnPrint.LngId = CType(125, Long)
        Me.sipBtnPrint.Location = New System.Drawing.Point(663, 1)
        Me.sipBtnPrint.Name = "sipBtnPrint"
        Me.sipBtnPrint.PaintBorder = True
        Me.sipBtnPrint.ShowFocus = True
        Me.sipBtnPrint.Size = New System.Drawing.Size(74, 25)
        Me.sipBtnPrint.TabIndex = 2
        Me.sipBtnPrint.Text = "Der Vorgang ist aufgrund des aktuellen Zustands des Objekts ungültig."
        Me.sipBtnPrint.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.sipBtnPrint.ToolTip = ""
        Me.sipBtnPrint.UseFixedBackColor = False
        '
        'btnHelp
        '
        Me.btnHelp.AllowDrag = False
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.BackColor = System.Drawing.SystemColors.Control
        Me.btnHelp.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnHelp.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnHelp.ButtonText = "?"
        Me.btnHelp.Checked = False
        Me.btnHelp.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnHelp.DrawEdge = True
        Me.btnHelp.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnHelp.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.btnHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.btnHelp.GlowEnabled = False
        Me.btnHelp.Image = Nothing
        Me.btnHelp.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.right
        Me.btnHelp.IsForToolStrip = True
        Me.btnHelp.Location = New System.Drawing.Point(1007, 1)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.PaintBorder = True
        Me.btnHelp.ShowFocus = True
        Me.btnHelp.Size = New System.Drawing.Size(25, 25)
        Me.btnHelp.TabIndex = 7
        Me.btnHelp.Text = "?"
        Me.btnHelp.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.btnHelp.ToolTip = ""
        Me.btnHelp.UseFixedBackColor = False
        '
        'sipBtnRefresh
        '
        Me.sipBtnRefresh.AllowDrag = False
        Me.sipBtnRefresh.BackColor = System.Drawing.SystemColors.Control
        Me.sipBtnRefresh.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.sipBtnRefresh.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.sipBtnRefresh.ButtonText = "1457"
        Me.sipBtnRefresh.Checked = False
        Me.sipBtnRefresh.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.sipBtnRefresh.DrawEdge = True
        Me.sipBtnRefresh.FixedBackColor = System.Drawing.SystemColors.Control
        Me.sipBtnRefresh.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.sipBtnRefresh.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sipBtnRefresh.GlowEnabled = False
        Me.sipBtnRefresh.Image = My.Resources.Refresh
        Me.sipBtnRefresh.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.right
        Me.sipBtnRefresh.IsForToolStrip = True
        Me.sipBtnRefresh.LngId = CType(1457, Long)
        Me.sipBtnRefresh.Location = New System.Drawing.Point(737, 1)
        Me.sipBtnRefresh.Name = "sipBtnRefresh"
        Me.sipBtnRefresh.PaintBorder = True
        Me.sipBtnRefresh.ShowFocus = True
        Me.sipBtnRefresh.Size = New System.Drawing.Size(96, 25)
        Me.sipBtnRefresh.TabIndex = 6
        Me.sipBtnRefresh.Text = "Der Vorgang ist aufgrund des aktuellen Zustands des Objekts ungültig."
        Me.sipBtnRefresh.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.sipBtnRefresh.ToolTip = ""
        Me.sipBtnRefresh.UseFixedBackColor = False
        '
        'chkShowLinks
        '
        Me.chkShowLinks.AllowDrag = False
        Me.chkShowLinks.BackColor = System.Drawing.SystemColors.Control
        Me.chkShowLinks.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.chkShowLinks.ButtonStyle = CType(6, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.chkShowLinks.ButtonText = "1941"
        Me.chkShowLinks.Checked = False
        Me.chkShowLinks.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.chkShowLinks.DrawEdge = True
        Me.chkShowLinks.FixedBackColor = System.Drawing.SystemColors.Control
        Me.chkShowLinks.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.chkShowLinks.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.chkShowLinks.GlowEnabled = False
        Me.chkShowLinks.Image = Nothing
        Me.chkShowLinks.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.right
        Me.chkShowLinks.IsForToolStrip = True
        Me.chkShowLinks.LngId = CType(1941, Long)
        Me.chkShowLinks.Location = New System.Drawing.Point(359, 1)
        Me.chkShowLinks.Name = "chkShowLinks"
        Me.chkShowLinks.PaintBorder = True
        Me.chkShowLinks.ShowFocus = True
        Me.chkShowLinks.Size = New System.Drawing.Size(115, 25)
        Me.chkShowLinks.TabIndex = 6
        Me.chkShowLinks.Text = "Der Vorgang ist aufgrund des aktuellen Zustands des Objekts ungültig."
        Me.chkShowLinks.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.chkShowLinks.ToolTip = ""
        Me.chkShowLinks.UseFixedBackColor = False
        '
        'sipBtnLck
        '
        Me.sipBtnLck.AllowDrag = False
        Me.sipBtnLck.BackColor = System.Drawing.SystemColors.Control
        Me.sipBtnLck.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.sipBtnLck.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.sipBtnLck.ButtonText = ""
        Me.sipBtnLck.Checked = False
        Me.sipBtnLck.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.sipBtnLck.DrawEdge = True
        Me.sipBtnLck.FixedBackColor = System.Drawing.SystemColors.Control
        Me.sipBtnLck.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.sipBtnLck.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sipBtnLck.GlowEnabled = False
        Me.sipBtnLck.Image = My.Resources.locked
        Me.sipBtnLck.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.right
        Me.sipBtnLck.IsForToolStrip = True
        Me.sipBtnLck.LngId = CType(1944, Long)
        Me.sipBtnLck.Location = New System.Drawing.Point(3, 1)
        Me.sipBtnLck.Name = "sipBtnLck"
        Me.sipBtnLck.PaintBorder = True
        Me.sipBtnLck.ShowFocus = True
        Me.sipBtnLck.Size = New System.Drawing.Size(100, 25)
        Me.sipBtnLck.TabIndex = 1
        Me.sipBtnLck.Text = "Der Vorgang ist aufgrund des aktuellen Zustands des Objekts ungültig."
        Me.sipBtnLck.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.sipBtnLck.ToolTip = ""
        Me.sipBtnLck.UseFixedBackColor = False
        '
        'sipBtnCreateNew
        '
        Me.sipBtnCreateNew.AllowDrag = False
        Me.sipBtnCreateNew.BackColor = System.Drawing.SystemColors.Control
        Me.sipBtnCreateNew.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.sipBtnCreateNew.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.sipBtnCreateNew.ButtonText = "1928"
        Me.sipBtnCreateNew.Checked = False
        Me.sipBtnCreateNew.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.sipBtnCreateNew.DrawEdge = True
        Me.sipBtnCreateNew.FixedBackColor = System.Drawing.SystemColors.Control
        Me.sipBtnCreateNew.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.sipBtnCreateNew.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sipBtnCreateNew.GlowEnabled = False
        Me.sipBtnCreateNew.Image = Nothing
        Me.sipBtnCreateNew.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.right
        Me.sipBtnCreateNew.IsForToolStrip = True
        Me.sipBtnCreateNew.LngId = CType(1928, Long)
        Me.sipBtnCreateNew.Location = New System.Drawing.Point(263, 1)
        Me.sipBtnCreateNew.Name = "sipBtnCreateNew"
        Me.sipBtnCreateNew.PaintBorder = True
        Me.sipBtnCreateNew.ShowFocus = True
        Me.sipBtnCreateNew.Size = New System.Drawing.Size(96, 25)
        Me.sipBtnCreateNew.TabIndex = 1
        Me.sipBtnCreateNew.Text = "Der Vorgang ist aufgrund des aktuellen Zustands des Objekts ungültig."
        Me.sipBtnCreateNew.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.sipBtnCreateNew.ToolTip = ""
        Me.sipBtnCreateNew.UseFixedBackColor = False
        '
        'sipBtnZoomOut
        '
        Me.sipBtnZoomOut.AllowDrag = False
        Me.sipBtnZoomOut.BackColor = System.Drawing.SystemColors.Control
        Me.sipBtnZoomOut.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.sipBtnZoomOut.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.sipBtnZoomOut.ButtonText = ""
        Me.sipBtnZoomOut.Checked = False
        Me.sipBtnZoomOut.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.sipBtnZoomOut.DrawEdge = True
        Me.sipBtnZoomOut.FixedBackColor = System.Drawing.SystemColors.Control
        Me.sipBtnZoomOut.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.sipBtnZoomOut.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sipBtnZoomOut.GlowEnabled = False
        Me.sipBtnZoomOut.Image = My.Resources.ZoomMinus
        Me.sipBtnZoomOut.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.sipBtnZoomOut.IsForToolStrip = True
        Me.sipBtnZoomOut.LngId = CType(0, Long)
        Me.sipBtnZoomOut.Location = New System.Drawing.Point(515, 1)
        Me.sipBtnZoomOut.Name = "sipBtnZoomOut"
        Me.sipBtnZoomOut.PaintBorder = True
        Me.sipBtnZoomOut.ShowFocus = True
        Me.sipBtnZoomOut.Size = New System.Drawing.Size(31, 25)
        Me.sipBtnZoomOut.TabIndex = 3
        Me.sipBtnZoomOut.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.sipBtnZoomOut.ToolTip = ""
        Me.sipBtnZoomOut.UseFixedBackColor = False
        '
        'SipToolStripButtonControl1
        '
        Me.SipToolStripButtonControl1.AllowDrag = False
        Me.SipToolStripButtonControl1.BackColor = System.Drawing.SystemColors.Control
        Me.SipToolStripButtonControl1.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.SipToolStripButtonControl1.ButtonStyle = CType(7, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.SipToolStripButtonControl1.ButtonText = "SipToolStripButtonControl1"
        Me.SipToolStripButtonControl1.Checked = False
        Me.SipToolStripButtonControl1.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.SipToolStripButtonControl1.DrawEdge = True
        Me.SipToolStripButtonControl1.FixedBackColor = System.Drawing.SystemColors.Control
        Me.SipToolStripButtonControl1.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.SipToolStripButtonControl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.SipToolStripButtonControl1.GlowEnabled = False
        Me.SipToolStripButtonControl1.Image = Nothing
        Me.SipToolStripButtonControl1.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.right
        Me.SipToolStripButtonControl1.IsForToolStrip = True
        Me.SipToolStripButtonControl1.LngId = CType(0, Long)
        Me.SipToolStripButtonControl1.Location = New System.Drawing.Point(474, 1)
        Me.SipToolStripButtonControl1.Name = "SipToolStripButtonControl1"
        Me.SipToolStripButtonControl1.PaintBorder = True
        Me.SipToolStripButtonControl1.ShowFocus = True
        Me.SipToolStripButtonControl1.Size = New System.Drawing.Size(10, 25)
        Me.SipToolStripButtonControl1.TabIndex = 0
        Me.SipToolStripButtonControl1.Text = "SipToolStripButtonControl1"
        Me.SipToolStripButtonControl1.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.SipToolStripButtonControl1.ToolTip = ""
        Me.SipToolStripButtonControl1.UseFixedBackColor = False
        '
        'sipShwLegendChk
        '
        Me.sipShwLegendChk.AllowDrag = False
        Me.sipShwLegendChk.BackColor = System.Drawing.SystemColors.Control
        Me.sipShwLegendChk.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.sipShwLegendChk.BackGroundStyle = Common.Controls.SipToolStripDropDownButtonControl.SipToolButtonBGStyle.style
        Me.sipShwLegendChk.ButtonStyle = CType(6, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.sipShwLegendChk.ButtonText = "1938"
        Me.sipShwLegendChk.Checked = True
        Me.sipShwLegendChk.CheckStyle = Common.Controls.SipContextMenu.CheckType.Check
        Me.sipShwLegendChk.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.sipShwLegendChk.DrawEdge = True
        Me.sipShwLegendChk.DropDownStyle = Common.Controls.SipDropDownButton.SipDropDownButtonStyle.DropDownButton
        Me.sipShwLegendChk.FixedBackColor = System.Drawing.SystemColors.Control
        Me.sipShwLegendChk.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.sipShwLegendChk.FixedText = False
        Me.sipShwLegendChk.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sipShwLegendChk.GlowEnabled = False
        Me.sipShwLegendChk.Image = Nothing
        Me.sipShwLegendChk.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.right
        Me.sipShwLegendChk.IsForToolStrip = True
        Me.sipShwLegendChk.ItemHeight = 20
        Me.sipShwLegendChk.LngId = CType(1938, Long)
        Me.sipShwLegendChk.Location = New System.Drawing.Point(103, 1)
        Me.sipShwLegendChk.MinimumSize = New System.Drawing.Size(20, 20)
        Me.sipShwLegendChk.Name = "sipShwLegendChk"
        Me.sipShwLegendChk.PaintBorder = True
        Me.sipShwLegendChk.SelectedItem = "Der Vorgang ist aufgrund des aktuellen Zustands des Objekts ungültig."
        Me.sipShwLegendChk.SelectedKey = ""
        Me.sipShwLegendChk.ShowArrow = False
        Me.sipShwLegendChk.ShowCheck = False
        Me.sipShwLegendChk.ShowFocus = True
        Me.sipShwLegendChk.ShowImage = False
        Me.sipShwLegendChk.Size = New System.Drawing.Size(160, 25)
        Me.sipShwLegendChk.TabIndex = 1
        Me.sipShwLegendChk.Text = "Der Vorgang ist aufgrund des aktuellen Zustands des Objekts ungültig."
        Me.sipShwLegendChk.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.sipShwLegendChk.ToolTip = ""
        Me.sipShwLegendChk.UseFixedBackColor = False
        '
        'sipBtnExport
        '
        Me.sipBtnExport.AllowDrag = False
        Me.sipBtnExport.BackColor = System.Drawing.SystemColors.Control
        Me.sipBtnExport.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.sipBtnExport.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.sipBtnExport.ButtonText = "178"
        Me.sipBtnExport.Checked = False
        Me.sipBtnExport.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.sipBtnExport.DrawEdge = True
        Me.sipBtnExport.FixedBackColor = System.Drawing.SystemColors.Control
        Me.sipBtnExport.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.sipBtnExport.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sipBtnExport.GlowEnabled = False
        Me.sipBtnExport.Image = My.Resources.File_Export
        Me.sipBtnExport.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.right
        Me.sipBtnExport.IsForToolStrip = True
        Me.sipBtnExport.LngId = CType(178, Long)
        Me.sipBtnExport.Location = New System.Drawing.Point(587, 1)
        Me.sipBtnExport.Name = "sipBtnExport"
        Me.sipBtnExport.PaintBorder = True
        Me.sipBtnExport.ShowFocus = True
        Me.sipBtnExport.Size = New System.Drawing.Size(76, 25)
        Me.sipBtnExport.TabIndex = 5
        Me.sipBtnExport.Text = "Der Vorgang ist aufgrund des aktuellen Zustands des Objekts ungültig."
        Me.sipBtnExport.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.sipBtnExport.ToolTip = ""
        Me.sipBtnExport.UseFixedBackColor = False
        '
        'SipToolStripButtonControl2
        '
        Me.SipToolStripButtonControl2.AllowDrag = False
        Me.SipToolStripButtonControl2.BackColor = System.Drawing.SystemColors.Control
        Me.SipToolStripButtonControl2.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.SipToolStripButtonControl2.ButtonStyle = CType(7, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.SipToolStripButtonControl2.ButtonText = "SipToolStripButtonControl2"
        Me.SipToolStripButtonControl2.Checked = False
        Me.SipToolStripButtonControl2.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.SipToolStripButtonControl2.DrawEdge = True
        Me.SipToolStripButtonControl2.FixedBackColor = System.Drawing.SystemColors.Control
        Me.SipToolStripButtonControl2.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.SipToolStripButtonControl2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.SipToolStripButtonControl2.GlowEnabled = False
        Me.SipToolStripButtonControl2.Image = Nothing
        Me.SipToolStripButtonControl2.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.right
        Me.SipToolStripButtonControl2.IsForToolStrip = True
        Me.SipToolStripButtonControl2.LngId = CType(0, Long)
        Me.SipToolStripButtonControl2.Location = New System.Drawing.Point(577, 1)
        Me.SipToolStripButtonControl2.Name = "SipToolStripButtonControl2"
        Me.SipToolStripButtonControl2.PaintBorder = True
        Me.SipToolStripButtonControl2.ShowFocus = True
        Me.SipToolStripButtonControl2.Size = New System.Drawing.Size(10, 25)
        Me.SipToolStripButtonControl2.TabIndex = 1
        Me.SipToolStripButtonControl2.Text = "SipToolStripButtonControl2"
        Me.SipToolStripButtonControl2.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.SipToolStripButtonControl2.ToolTip = ""
        Me.SipToolStripButtonControl2.UseFixedBackColor = False
        '
        'sipBtnZoomIn
        '
        Me.sipBtnZoomIn.AllowDrag = False
        Me.sipBtnZoomIn.BackColor = System.Drawing.SystemColors.Control
        Me.sipBtnZoomIn.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.sipBtnZoomIn.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.sipBtnZoomIn.ButtonText = ""
        Me.sipBtnZoomIn.Checked = False
        Me.sipBtnZoomIn.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.sipBtnZoomIn.DrawEdge = True
        Me.sipBtnZoomIn.FixedBackColor = System.Drawing.SystemColors.Control
        Me.sipBtnZoomIn.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.sipBtnZoomIn.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sipBtnZoomIn.GlowEnabled = False
        Me.sipBtnZoomIn.Image = My.Resources.ZoomPlus
        Me.sipBtnZoomIn.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.sipBtnZoomIn.IsForToolStrip = True
        Me.sipBtnZoomIn.LngId = CType(0, Long)
        Me.sipBtnZoomIn.Location = New System.Drawing.Point(546, 1)
        Me.sipBtnZoomIn.Name = "sipBtnZoomIn"
        Me.sipBtnZoomIn.PaintBorder = True
        Me.sipBtnZoomIn.ShowFocus = True
        Me.sipBtnZoomIn.Size = New System.Drawing.Size(31, 25)
        Me.sipBtnZoomIn.TabIndex = 2
        Me.sipBtnZoomIn.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.sipBtnZoomIn.ToolTip = ""
        Me.sipBtnZoomIn.UseFixedBackColor = False
        '
        'sipBtnCentre
        '
        Me.sipBtnCentre.AllowDrag = False
        Me.sipBtnCentre.BackColor = System.Drawing.SystemColors.Control
        Me.sipBtnCentre.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.sipBtnCentre.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.sipBtnCentre.ButtonText = ""
        Me.sipBtnCentre.Checked = False
        Me.sipBtnCentre.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.sipBtnCentre.DrawEdge = True
        Me.sipBtnCentre.FixedBackColor = System.Drawing.SystemColors.Control
        Me.sipBtnCentre.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.sipBtnCentre.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sipBtnCentre.GlowEnabled = False
        Me.sipBtnCentre.Image = My.Resources.Fit
        Me.sipBtnCentre.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.sipBtnCentre.IsForToolStrip = True
        Me.sipBtnCentre.LngId = CType(0, Long)
        Me.sipBtnCentre.Location = New System.Drawing.Point(484, 1)
        Me.sipBtnCentre.Name = "sipBtnCentre"
        Me.sipBtnCentre.PaintBorder = True
        Me.sipBtnCentre.ShowFocus = True
        Me.sipBtnCentre.Size = New System.Drawing.Size(31, 25)
        Me.sipBtnCentre.TabIndex = 4
        Me.sipBtnCentre.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.sipBtnCentre.ToolTip = ""
        Me.sipBtnCentre.UseFixedBackColor = False
        '
        'famDiagView
        '
        Me.famDiagView.AutoScrollAmount = 50.0!
        Me.famDiagView.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.famDiagView.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.famDiagView.Behavior = MindFusion.Diagramming.Behavior.Design
        Me.famDiagView.Diagram = Me.famDiag
        Me.famDiagView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.famDiagView.Location = New System.Drawing.Point(0, 0)
        Me.famDiagView.Name = "famDiagView"
        Me.famDiagView.Size = New System.Drawing.Size(1032, 597)
        Me.famDiagView.TabIndex = 0
        Me.famDiagView.Text = "DiagramView1"
        Me.famDiagView.UpdateTextOnZoom = True
        '
        'lblLoading
        '
        Me.lblLoading.AutoSize = True
        Me.lblLoading.Font = New System.Drawing.Font("Verdana", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLoading.Location = New System.Drawing.Point(12, 18)
        Me.lblLoading.Name = "lblLoading"
        Me.lblLoading.Size = New System.Drawing.Size(160, 32)
        Me.lblLoading.TabIndex = 1
        Me.lblLoading.Text = "Loading ..."
        Me.lblLoading.Visible = False
        '
        'hostLoading
        '
        Me.hostLoading.Location = New System.Drawing.Point(178, 18)
        Me.hostLoading.Name = "hostLoading"
        Me.hostLoading.Size = New System.Drawing.Size(37, 32)
        Me.hostLoading.TabIndex = 2
        Me.hostLoading.Text = "ElementHost1"
        Me.hostLoading.Visible = False
        '
        'FormFamilyChart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1032, 623)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormFamilyChart"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.sipBtnPrint, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnHelp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sipBtnRefresh, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkShowLinks, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sipBtnLck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sipBtnCreateNew, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sipBtnZoomOut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SipToolStripButtonControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sipShwLegendChk, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sipBtnExport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SipToolStripButtonControl2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sipBtnZoomIn, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sipBtnCentre, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents famDiagView As MindFusion.Diagramming.WinForms.DiagramView
    Friend WithEvents famDiag As MindFusion.Diagramming.Diagram
    Friend WithEvents sipBtnLck As LngSelect.LocalisedControls.SipToolStripButtonControl
    Friend WithEvents sipBtnZoomIn As LngSelect.LocalisedControls.SipToolStripButtonControl
    Friend WithEvents sipBtnZoomOut As LngSelect.LocalisedControls.SipToolStripButtonControl
    Friend WithEvents sipBtnCentre As LngSelect.LocalisedControls.SipToolStripButtonControl
    Friend WithEvents sipBtnExport As LngSelect.LocalisedControls.SipToolStripButtonControl
    Friend WithEvents sipShwLegendChk As LngSelect.LocalisedControls.SipToolStripDropDownButtonControl
    Friend WithEvents SipToolStripButtonControl1 As LngSelect.LocalisedControls.SipToolStripButtonControl
    Friend WithEvents SipToolStripButtonControl2 As LngSelect.LocalisedControls.SipToolStripButtonControl
    Friend WithEvents sipBtnCreateNew As LngSelect.LocalisedControls.SipToolStripButtonControl
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents chkShowLinks As LngSelect.LocalisedControls.SipToolStripButtonControl
    Friend WithEvents saveFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents sipBtnRefresh As LngSelect.LocalisedControls.SipToolStripButtonControl
    Friend WithEvents btnHelp As Common.Controls.SipToolStripButtonControl
    Friend WithEvents sipBtnPrint As LngSelect.LocalisedControls.SipToolStripButtonControl
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents hostLoading As System.Windows.Forms.Control
    Friend WithEvents lblLoading As System.Windows.Forms.Label
End Class
