<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmShwTree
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmShwTree))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.sipBtnPrint = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.btnTitle = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.sipBtnExport = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.SipToolStripButtonControl2 = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.btnHelp = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.btnSwtchLayer = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.SipToolStripButtonControl3 = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.btnFilter = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.btnLock = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.btnFit = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.btnZoomOut = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.btnZoomIn = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.TabCtrl = New System.Windows.Forms.CustomTabControl()
        Me.Tab1 = New LngSelect.LocalisedControls.TabPage()
        Me.DiagramView1 = New MindFusion.Diagramming.WinForms.DiagramView()
        Me.treeDiag = New MindFusion.Diagramming.Diagram()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.Diagram1 = New MindFusion.Diagramming.Diagram()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.sipBtnPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnTitle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sipBtnExport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SipToolStripButtonControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnSwtchLayer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SipToolStripButtonControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnFilter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnLock, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnFit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnZoomOut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnZoomIn, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabCtrl.SuspendLayout()
        Me.Tab1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.SplitContainer1.Panel1.BackgroundImage = My.Resources.Resources.tst
        Me.SplitContainer1.Panel1.Controls.Add(Me.sipBtnPrint)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnTitle)
        Me.SplitContainer1.Panel1.Controls.Add(Me.sipBtnExport)
        Me.SplitContainer1.Panel1.Controls.Add(Me.SipToolStripButtonControl2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnHelp)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnSwtchLayer)
        Me.SplitContainer1.Panel1.Controls.Add(Me.SipToolStripButtonControl3)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnFilter)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnLock)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnFit)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnZoomOut)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnZoomIn)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.TabCtrl)
        Me.SplitContainer1.Size = New System.Drawing.Size(951, 503)
        Me.SplitContainer1.SplitterDistance = 25
        Me.SplitContainer1.SplitterWidth = 1
        Me.SplitContainer1.TabIndex = 1
        '
        'sipBtnPrint
        '
        Me.sipBtnPrint.AllowDrag = False
        Me.sipBtnPrint.BackColor = System.Drawing.SystemColors.Control
        Me.sipBtnPrint.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.sipBtnPrint.ButtonStyle = Global.Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.sipBtnPrint.ButtonText = "1928"
        Me.sipBtnPrint.Checked = False
        Me.sipBtnPrint.ColorStyle = Global.Common.Controls.Constants.Colors.ColorStyle.blue
        Me.sipBtnPrint.DrawEdge = True
        Me.sipBtnPrint.FixedBackColor = System.Drawing.SystemColors.Control
        Me.sipBtnPrint.FixedMStat = Global.Common.Controls.Constants.MouseState.none
        Me.sipBtnPrint.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sipBtnPrint.GlowEnabled = False
        Me.sipBtnPrint.Image = My.Resources.Resources.printer
        Me.sipBtnPrint.ImageAlign = Global.Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.sipBtnPrint.IsForToolStrip = True
        Me.sipBtnPrint.LngId = 125
        Me.sipBtnPrint.Location = New System.Drawing.Point(563, 1)
        Me.sipBtnPrint.Name = "sipBtnPrint"
        Me.sipBtnPrint.PaintBorder = True
        Me.sipBtnPrint.ShowFocus = True
        Me.sipBtnPrint.Size = New System.Drawing.Size(74, 25)
        Me.sipBtnPrint.TabIndex = 7
        Me.sipBtnPrint.Text = "Drucken"
        Me.sipBtnPrint.TextAlign = Global.Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.sipBtnPrint.ToolTip = ""
        Me.sipBtnPrint.UseFixedBackColor = False
        '
        'btnTitle
        '
        Me.btnTitle.AllowDrag = False
        Me.btnTitle.BackColor = System.Drawing.SystemColors.Window
        Me.btnTitle.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnTitle.ButtonStyle = Global.Common.Controls.SipSimpleButton.SipSimpleButtonStyle.check
        Me.btnTitle.ButtonText = "Show Title"
        Me.btnTitle.Checked = False
        Me.btnTitle.ColorStyle = Global.Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnTitle.DrawEdge = True
        Me.btnTitle.FixedBackColor = System.Drawing.SystemColors.Window
        Me.btnTitle.FixedMStat = Global.Common.Controls.Constants.MouseState.none
        Me.btnTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.btnTitle.GlowEnabled = False
        Me.btnTitle.Image = Nothing
        Me.btnTitle.ImageAlign = Global.Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnTitle.IsForToolStrip = True
        Me.btnTitle.LngId = 2807
        Me.btnTitle.Location = New System.Drawing.Point(357, 1)
        Me.btnTitle.Name = "btnTitle"
        Me.btnTitle.PaintBorder = True
        Me.btnTitle.ShowFocus = True
        Me.btnTitle.Size = New System.Drawing.Size(120, 25)
        Me.btnTitle.TabIndex = 5
        Me.btnTitle.TextAlign = Global.Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.btnTitle.ToolTip = ""
        Me.btnTitle.UseFixedBackColor = False
        '
        'sipBtnExport
        '
        Me.sipBtnExport.AllowDrag = False
        Me.sipBtnExport.BackColor = System.Drawing.SystemColors.Control
        Me.sipBtnExport.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.sipBtnExport.ButtonStyle = Global.Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.sipBtnExport.ButtonText = "178"
        Me.sipBtnExport.Checked = False
        Me.sipBtnExport.ColorStyle = Global.Common.Controls.Constants.Colors.ColorStyle.blue
        Me.sipBtnExport.DrawEdge = True
        Me.sipBtnExport.FixedBackColor = System.Drawing.SystemColors.Control
        Me.sipBtnExport.FixedMStat = Global.Common.Controls.Constants.MouseState.none
        Me.sipBtnExport.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sipBtnExport.GlowEnabled = False
        Me.sipBtnExport.Image = My.Resources.Resources.File_Export
        Me.sipBtnExport.ImageAlign = Global.Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.sipBtnExport.IsForToolStrip = True
        Me.sipBtnExport.LngId = 178
        Me.sipBtnExport.Location = New System.Drawing.Point(487, 1)
        Me.sipBtnExport.Name = "sipBtnExport"
        Me.sipBtnExport.PaintBorder = True
        Me.sipBtnExport.ShowFocus = True
        Me.sipBtnExport.Size = New System.Drawing.Size(76, 25)
        Me.sipBtnExport.TabIndex = 8
        Me.sipBtnExport.Text = "Export"
        Me.sipBtnExport.TextAlign = Global.Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.sipBtnExport.ToolTip = ""
        Me.sipBtnExport.UseFixedBackColor = False
        '
        'SipToolStripButtonControl2
        '
        Me.SipToolStripButtonControl2.AllowDrag = False
        Me.SipToolStripButtonControl2.BackColor = System.Drawing.SystemColors.Control
        Me.SipToolStripButtonControl2.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.SipToolStripButtonControl2.ButtonStyle = Global.Common.Controls.SipSimpleButton.SipSimpleButtonStyle.separator
        Me.SipToolStripButtonControl2.ButtonText = "SipToolStripButtonControl2"
        Me.SipToolStripButtonControl2.Checked = False
        Me.SipToolStripButtonControl2.ColorStyle = Global.Common.Controls.Constants.Colors.ColorStyle.blue
        Me.SipToolStripButtonControl2.DrawEdge = True
        Me.SipToolStripButtonControl2.FixedBackColor = System.Drawing.SystemColors.Control
        Me.SipToolStripButtonControl2.FixedMStat = Global.Common.Controls.Constants.MouseState.none
        Me.SipToolStripButtonControl2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.SipToolStripButtonControl2.GlowEnabled = False
        Me.SipToolStripButtonControl2.Image = Nothing
        Me.SipToolStripButtonControl2.ImageAlign = Global.Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.SipToolStripButtonControl2.IsForToolStrip = True
        Me.SipToolStripButtonControl2.LngId = 0
        Me.SipToolStripButtonControl2.Location = New System.Drawing.Point(477, 1)
        Me.SipToolStripButtonControl2.Name = "SipToolStripButtonControl2"
        Me.SipToolStripButtonControl2.PaintBorder = True
        Me.SipToolStripButtonControl2.ShowFocus = True
        Me.SipToolStripButtonControl2.Size = New System.Drawing.Size(10, 25)
        Me.SipToolStripButtonControl2.TabIndex = 6
        Me.SipToolStripButtonControl2.Text = "SipToolStripButtonControl2"
        Me.SipToolStripButtonControl2.TextAlign = Global.Common.Controls.SipSimpleButton.SipButtonTextAlign.rigthOfImage
        Me.SipToolStripButtonControl2.ToolTip = ""
        Me.SipToolStripButtonControl2.UseFixedBackColor = False
        '
        'btnHelp
        '
        Me.btnHelp.AllowDrag = False
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.BackColor = System.Drawing.SystemColors.Window
        Me.btnHelp.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnHelp.ButtonStyle = Global.Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnHelp.ButtonText = "?"
        Me.btnHelp.Checked = False
        Me.btnHelp.ColorStyle = Global.Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnHelp.DrawEdge = True
        Me.btnHelp.FixedBackColor = System.Drawing.SystemColors.Window
        Me.btnHelp.FixedMStat = Global.Common.Controls.Constants.MouseState.none
        Me.btnHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.btnHelp.GlowEnabled = False
        Me.btnHelp.Image = Nothing
        Me.btnHelp.ImageAlign = Global.Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnHelp.IsForToolStrip = True
        Me.btnHelp.LngId = 0
        Me.btnHelp.Location = New System.Drawing.Point(926, 1)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.PaintBorder = True
        Me.btnHelp.ShowFocus = True
        Me.btnHelp.Size = New System.Drawing.Size(25, 25)
        Me.btnHelp.TabIndex = 4
        Me.btnHelp.Text = "?"
        Me.btnHelp.TextAlign = Global.Common.Controls.SipSimpleButton.SipButtonTextAlign.rigthOfImage
        Me.btnHelp.ToolTip = ""
        Me.btnHelp.UseFixedBackColor = False
        '
        'btnSwtchLayer
        '
        Me.btnSwtchLayer.AllowDrag = False
        Me.btnSwtchLayer.BackColor = System.Drawing.SystemColors.Window
        Me.btnSwtchLayer.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnSwtchLayer.ButtonStyle = Global.Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnSwtchLayer.ButtonText = "1928"
        Me.btnSwtchLayer.Checked = False
        Me.btnSwtchLayer.ColorStyle = Global.Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnSwtchLayer.DrawEdge = True
        Me.btnSwtchLayer.FixedBackColor = System.Drawing.SystemColors.Window
        Me.btnSwtchLayer.FixedMStat = Global.Common.Controls.Constants.MouseState.none
        Me.btnSwtchLayer.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.btnSwtchLayer.GlowEnabled = False
        Me.btnSwtchLayer.Image = Nothing
        Me.btnSwtchLayer.ImageAlign = Global.Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnSwtchLayer.IsForToolStrip = True
        Me.btnSwtchLayer.LngId = 1923
        Me.btnSwtchLayer.Location = New System.Drawing.Point(194, 1)
        Me.btnSwtchLayer.Name = "btnSwtchLayer"
        Me.btnSwtchLayer.PaintBorder = True
        Me.btnSwtchLayer.ShowFocus = True
        Me.btnSwtchLayer.Size = New System.Drawing.Size(96, 25)
        Me.btnSwtchLayer.TabIndex = 2
        Me.btnSwtchLayer.Text = "Neu erstellen"
        Me.btnSwtchLayer.TextAlign = Global.Common.Controls.SipSimpleButton.SipButtonTextAlign.rigthOfImage
        Me.btnSwtchLayer.ToolTip = ""
        Me.btnSwtchLayer.UseFixedBackColor = False
        '
        'SipToolStripButtonControl3
        '
        Me.SipToolStripButtonControl3.AllowDrag = False
        Me.SipToolStripButtonControl3.BackColor = System.Drawing.SystemColors.Window
        Me.SipToolStripButtonControl3.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.SipToolStripButtonControl3.ButtonStyle = Global.Common.Controls.SipSimpleButton.SipSimpleButtonStyle.separator
        Me.SipToolStripButtonControl3.ButtonText = "SipToolStripButtonControl3"
        Me.SipToolStripButtonControl3.Checked = False
        Me.SipToolStripButtonControl3.ColorStyle = Global.Common.Controls.Constants.Colors.ColorStyle.blue
        Me.SipToolStripButtonControl3.DrawEdge = True
        Me.SipToolStripButtonControl3.FixedBackColor = System.Drawing.SystemColors.Window
        Me.SipToolStripButtonControl3.FixedMStat = Global.Common.Controls.Constants.MouseState.none
        Me.SipToolStripButtonControl3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.SipToolStripButtonControl3.GlowEnabled = False
        Me.SipToolStripButtonControl3.Image = Nothing
        Me.SipToolStripButtonControl3.ImageAlign = Global.Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.SipToolStripButtonControl3.IsForToolStrip = True
        Me.SipToolStripButtonControl3.LngId = 0
        Me.SipToolStripButtonControl3.Location = New System.Drawing.Point(290, 1)
        Me.SipToolStripButtonControl3.Name = "SipToolStripButtonControl3"
        Me.SipToolStripButtonControl3.PaintBorder = True
        Me.SipToolStripButtonControl3.ShowFocus = True
        Me.SipToolStripButtonControl3.Size = New System.Drawing.Size(10, 25)
        Me.SipToolStripButtonControl3.TabIndex = 1
        Me.SipToolStripButtonControl3.Text = "SipToolStripButtonControl3"
        Me.SipToolStripButtonControl3.TextAlign = Global.Common.Controls.SipSimpleButton.SipButtonTextAlign.rigthOfImage
        Me.SipToolStripButtonControl3.ToolTip = ""
        Me.SipToolStripButtonControl3.UseFixedBackColor = False
        '
        'btnFilter
        '
        Me.btnFilter.AllowDrag = False
        Me.btnFilter.BackColor = System.Drawing.SystemColors.Window
        Me.btnFilter.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnFilter.ButtonStyle = Global.Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnFilter.ButtonText = "Filter"
        Me.btnFilter.Checked = False
        Me.btnFilter.ColorStyle = Global.Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnFilter.DrawEdge = True
        Me.btnFilter.FixedBackColor = System.Drawing.SystemColors.Window
        Me.btnFilter.FixedMStat = Global.Common.Controls.Constants.MouseState.none
        Me.btnFilter.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.btnFilter.GlowEnabled = False
        Me.btnFilter.Image = Nothing
        Me.btnFilter.ImageAlign = Global.Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnFilter.IsForToolStrip = True
        Me.btnFilter.LngId = 0
        Me.btnFilter.Location = New System.Drawing.Point(300, 1)
        Me.btnFilter.Name = "btnFilter"
        Me.btnFilter.PaintBorder = True
        Me.btnFilter.ShowFocus = True
        Me.btnFilter.Size = New System.Drawing.Size(57, 25)
        Me.btnFilter.TabIndex = 3
        Me.btnFilter.Text = "Filter"
        Me.btnFilter.TextAlign = Global.Common.Controls.SipSimpleButton.SipButtonTextAlign.rigthOfImage
        Me.btnFilter.ToolTip = ""
        Me.btnFilter.UseFixedBackColor = False
        '
        'btnLock
        '
        Me.btnLock.AllowDrag = False
        Me.btnLock.BackColor = System.Drawing.SystemColors.Window
        Me.btnLock.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnLock.ButtonStyle = Global.Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnLock.ButtonText = "1944"
        Me.btnLock.Checked = False
        Me.btnLock.ColorStyle = Global.Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnLock.DrawEdge = True
        Me.btnLock.FixedBackColor = System.Drawing.SystemColors.Window
        Me.btnLock.FixedMStat = Global.Common.Controls.Constants.MouseState.none
        Me.btnLock.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.btnLock.GlowEnabled = False
        Me.btnLock.Image = My.Resources.Resources.locked2
        Me.btnLock.ImageAlign = Global.Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnLock.IsForToolStrip = True
        Me.btnLock.LngId = 1944
        Me.btnLock.Location = New System.Drawing.Point(1, 1)
        Me.btnLock.Name = "btnLock"
        Me.btnLock.PaintBorder = True
        Me.btnLock.ShowFocus = True
        Me.btnLock.Size = New System.Drawing.Size(100, 25)
        Me.btnLock.TabIndex = 4
        Me.btnLock.Text = "Entsperren"
        Me.btnLock.TextAlign = Global.Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.btnLock.ToolTip = ""
        Me.btnLock.UseFixedBackColor = False
        '
        'btnFit
        '
        Me.btnFit.AllowDrag = False
        Me.btnFit.BackColor = System.Drawing.SystemColors.Control
        Me.btnFit.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnFit.ButtonStyle = Global.Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnFit.ButtonText = ""
        Me.btnFit.Checked = False
        Me.btnFit.ColorStyle = Global.Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnFit.DrawEdge = True
        Me.btnFit.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnFit.FixedMStat = Global.Common.Controls.Constants.MouseState.none
        Me.btnFit.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.btnFit.GlowEnabled = False
        Me.btnFit.Image = My.Resources.Resources.Fit
        Me.btnFit.ImageAlign = Global.Common.Controls.SipSimpleButton.SipButtonImageAlign.right
        Me.btnFit.IsForToolStrip = True
        Me.btnFit.LngId = 0
        Me.btnFit.Location = New System.Drawing.Point(163, 1)
        Me.btnFit.Name = "btnFit"
        Me.btnFit.PaintBorder = True
        Me.btnFit.ShowFocus = True
        Me.btnFit.Size = New System.Drawing.Size(31, 25)
        Me.btnFit.TabIndex = 3
        Me.btnFit.TextAlign = Global.Common.Controls.SipSimpleButton.SipButtonTextAlign.rigthOfImage
        Me.btnFit.ToolTip = ""
        Me.btnFit.UseFixedBackColor = False
        '
        'btnZoomOut
        '
        Me.btnZoomOut.AllowDrag = False
        Me.btnZoomOut.BackColor = System.Drawing.SystemColors.Control
        Me.btnZoomOut.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnZoomOut.ButtonStyle = Global.Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnZoomOut.ButtonText = ""
        Me.btnZoomOut.Checked = False
        Me.btnZoomOut.ColorStyle = Global.Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnZoomOut.DrawEdge = True
        Me.btnZoomOut.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnZoomOut.FixedMStat = Global.Common.Controls.Constants.MouseState.none
        Me.btnZoomOut.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.btnZoomOut.GlowEnabled = False
        Me.btnZoomOut.Image = My.Resources.Resources.ZoomMinus
        Me.btnZoomOut.ImageAlign = Global.Common.Controls.SipSimpleButton.SipButtonImageAlign.right
        Me.btnZoomOut.IsForToolStrip = True
        Me.btnZoomOut.LngId = 0
        Me.btnZoomOut.Location = New System.Drawing.Point(101, 1)
        Me.btnZoomOut.Name = "btnZoomOut"
        Me.btnZoomOut.PaintBorder = True
        Me.btnZoomOut.ShowFocus = True
        Me.btnZoomOut.Size = New System.Drawing.Size(31, 25)
        Me.btnZoomOut.TabIndex = 2
        Me.btnZoomOut.TextAlign = Global.Common.Controls.SipSimpleButton.SipButtonTextAlign.rigthOfImage
        Me.btnZoomOut.ToolTip = ""
        Me.btnZoomOut.UseFixedBackColor = False
        '
        'btnZoomIn
        '
        Me.btnZoomIn.AllowDrag = False
        Me.btnZoomIn.BackColor = System.Drawing.SystemColors.Control
        Me.btnZoomIn.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnZoomIn.ButtonStyle = Global.Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnZoomIn.ButtonText = ""
        Me.btnZoomIn.Checked = False
        Me.btnZoomIn.ColorStyle = Global.Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnZoomIn.DrawEdge = True
        Me.btnZoomIn.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnZoomIn.FixedMStat = Global.Common.Controls.Constants.MouseState.none
        Me.btnZoomIn.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.btnZoomIn.GlowEnabled = False
        Me.btnZoomIn.Image = My.Resources.Resources.ZoomPlus2
        Me.btnZoomIn.ImageAlign = Global.Common.Controls.SipSimpleButton.SipButtonImageAlign.right
        Me.btnZoomIn.IsForToolStrip = True
        Me.btnZoomIn.LngId = 0
        Me.btnZoomIn.Location = New System.Drawing.Point(132, 1)
        Me.btnZoomIn.Name = "btnZoomIn"
        Me.btnZoomIn.PaintBorder = True
        Me.btnZoomIn.ShowFocus = True
        Me.btnZoomIn.Size = New System.Drawing.Size(31, 25)
        Me.btnZoomIn.TabIndex = 1
        Me.btnZoomIn.TextAlign = Global.Common.Controls.SipSimpleButton.SipButtonTextAlign.rigthOfImage
        Me.btnZoomIn.ToolTip = ""
        Me.btnZoomIn.UseFixedBackColor = False
        '
        'TabCtrl
        '
        Me.TabCtrl.Controls.Add(Me.Tab1)
        Me.TabCtrl.DisplayStyle = System.Windows.Forms.TabStyle.Chrome
        Me.TabCtrl.DisplayStyleProvider.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.TabCtrl.DisplayStyleProvider.BorderColorHot = System.Drawing.SystemColors.ControlDark
        Me.TabCtrl.DisplayStyleProvider.BorderColorSelected = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.TabCtrl.DisplayStyleProvider.CloserColor = System.Drawing.Color.DarkGray
        Me.TabCtrl.DisplayStyleProvider.CloserColorActive = System.Drawing.Color.White
        Me.TabCtrl.DisplayStyleProvider.FocusTrack = False
        Me.TabCtrl.DisplayStyleProvider.HotTrack = True
        Me.TabCtrl.DisplayStyleProvider.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TabCtrl.DisplayStyleProvider.Opacity = 1.0!
        Me.TabCtrl.DisplayStyleProvider.Overlap = 16
        Me.TabCtrl.DisplayStyleProvider.Padding = New System.Drawing.Point(7, 5)
        Me.TabCtrl.DisplayStyleProvider.Radius = 35
        Me.TabCtrl.DisplayStyleProvider.ShowTabCloser = True
        Me.TabCtrl.DisplayStyleProvider.TextColor = System.Drawing.SystemColors.ControlText
        Me.TabCtrl.DisplayStyleProvider.TextColorDisabled = System.Drawing.SystemColors.ControlDark
        Me.TabCtrl.DisplayStyleProvider.TextColorSelected = System.Drawing.SystemColors.ControlText
        Me.TabCtrl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabCtrl.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabCtrl.HotTrack = True
        Me.TabCtrl.Location = New System.Drawing.Point(0, 0)
        Me.TabCtrl.Name = "TabCtrl"
        Me.TabCtrl.SelectedIndex = 0
        Me.TabCtrl.Size = New System.Drawing.Size(951, 477)
        Me.TabCtrl.TabIndex = 1
        '
        'Tab1
        '
        Me.Tab1.Controls.Add(Me.DiagramView1)
        Me.Tab1.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.Tab1.LngId = 0
        Me.Tab1.Location = New System.Drawing.Point(4, 30)
        Me.Tab1.Name = "Tab1"
        Me.Tab1.Padding = New System.Windows.Forms.Padding(3)
        Me.Tab1.Size = New System.Drawing.Size(943, 443)
        Me.Tab1.TabIndex = 0
        Me.Tab1.UseVisualStyleBackColor = True
        '
        'DiagramView1
        '
        Me.DiagramView1.Diagram = Me.treeDiag
        Me.DiagramView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DiagramView1.Location = New System.Drawing.Point(3, 3)
        Me.DiagramView1.Name = "DiagramView1"
        Me.DiagramView1.Size = New System.Drawing.Size(937, 437)
        Me.DiagramView1.TabIndex = 0
        Me.DiagramView1.Text = "DiagramView1"
        '
        'frmShwTree
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(951, 503)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmShwTree"
        Me.Text = "Citationtree"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.sipBtnPrint, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnTitle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sipBtnExport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SipToolStripButtonControl2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnHelp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnSwtchLayer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SipToolStripButtonControl3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnFilter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnLock, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnFit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnZoomOut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnZoomIn, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabCtrl.ResumeLayout(False)
        Me.Tab1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents btnZoomIn As LngSelect.LocalisedControls.SipToolStripButtonControl
    Friend WithEvents btnZoomOut As LngSelect.LocalisedControls.SipToolStripButtonControl
    Friend WithEvents btnFit As LngSelect.LocalisedControls.SipToolStripButtonControl
    Friend WithEvents btnLock As LngSelect.LocalisedControls.SipToolStripButtonControl
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents btnSwtchLayer As LngSelect.LocalisedControls.SipToolStripButtonControl
    Friend WithEvents btnFilter As LngSelect.LocalisedControls.SipToolStripButtonControl
    Friend WithEvents SipToolStripButtonControl3 As LngSelect.LocalisedControls.SipToolStripButtonControl
    Friend WithEvents btnHelp As LngSelect.LocalisedControls.SipToolStripButtonControl
    Friend WithEvents btnTitle As LngSelect.LocalisedControls.SipToolStripButtonControl
    Friend WithEvents treeDiag As MindFusion.Diagramming.Diagram
    Friend WithEvents TabCtrl As System.Windows.Forms.CustomTabControl
    Friend WithEvents Tab1 As LngSelect.LocalisedControls.TabPage
    Friend WithEvents DiagramView1 As MindFusion.Diagramming.WinForms.DiagramView
    Friend WithEvents sipBtnPrint As LngSelect.LocalisedControls.SipToolStripButtonControl
    Friend WithEvents sipBtnExport As LngSelect.LocalisedControls.SipToolStripButtonControl
    Friend WithEvents SipToolStripButtonControl2 As LngSelect.LocalisedControls.SipToolStripButtonControl
    Friend WithEvents Diagram1 As MindFusion.Diagramming.Diagram
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
End Class
