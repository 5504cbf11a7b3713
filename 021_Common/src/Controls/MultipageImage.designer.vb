Namespace Controls

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MultipageImage
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.prgBar = New SipProgressBar()
        Me.btnPDF = New SipToolStripButtonControl()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.btnCopyImg = New SipToolStripButtonControl()
        Me.btnSaveTiff = New SipToolStripButtonControl()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btnRotateRight = New SipToolStripButtonControl()
        Me.btnRotateLeft = New SipToolStripButtonControl()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnLast = New SipToolStripButtonControl()
        Me.btnForward = New SipToolStripButtonControl()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblActPos = New System.Windows.Forms.Label()
        Me.btnBack = New SipToolStripButtonControl()
        Me.btnFirst = New SipToolStripButtonControl()
        Me.pnlShowAllBtn = New System.Windows.Forms.Panel()
        Me.btnShowAllBtn = New SipToolStripButtonControl()
        Me.picImage = New ZoomableImage()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Panel1.SuspendLayout()
        CType(Me.btnPDF, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnCopyImg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnSaveTiff, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnRotateRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnRotateLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnLast, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnForward, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnBack, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnFirst, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlShowAllBtn.SuspendLayout()
        CType(Me.btnShowAllBtn, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.prgBar)
        Me.Panel1.Controls.Add(Me.Panel5)
        Me.Panel1.Controls.Add(Me.btnPDF)
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Controls.Add(Me.btnCopyImg)
        Me.Panel1.Controls.Add(Me.btnSaveTiff)
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.btnRotateRight)
        Me.Panel1.Controls.Add(Me.btnRotateLeft)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.btnLast)
        Me.Panel1.Controls.Add(Me.btnForward)
        Me.Panel1.Controls.Add(Me.lblCount)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.lblActPos)
        Me.Panel1.Controls.Add(Me.btnBack)
        Me.Panel1.Controls.Add(Me.btnFirst)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 456)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(354, 20)
        Me.Panel1.TabIndex = 0
        '
        'prgBar
        '
        Me.prgBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.prgBar.GrayPercent = 0
        Me.prgBar.GreenPercent = 0
        Me.prgBar.Location = New System.Drawing.Point(307, 0)
        Me.prgBar.Name = "prgBar"
        Me.prgBar.OneStepTimeMS = 0
        Me.prgBar.RedPercent = 0
        Me.prgBar.Size = New System.Drawing.Size(47, 20)
        Me.prgBar.TabIndex = 13
        Me.prgBar.Visible = False
        '
        'btnPDF
        '
        Me.btnPDF.AllowDrag = False
        Me.btnPDF.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnPDF.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnPDF.ButtonStyle = SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnPDF.ButtonText = ""
        Me.btnPDF.Checked = False
        Me.btnPDF.ColorStyle = Constants.Colors.ColorStyle.blue
        Me.btnPDF.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnPDF.DrawEdge = True
        Me.btnPDF.FixedBackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnPDF.FixedMStat = Constants.MouseState.none
        Me.btnPDF.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.btnPDF.GlowEnabled = False
        Me.btnPDF.Image = Nothing
        Me.btnPDF.ImageAlign = SipSimpleButton.SipButtonImageAlign.left
        Me.btnPDF.IsForToolStrip = True
        Me.btnPDF.Location = New System.Drawing.Point(287, 0)
        Me.btnPDF.Name = "btnPDF"
        Me.btnPDF.PaintBorder = True
        Me.btnPDF.ShowFocus = True
        Me.btnPDF.Size = New System.Drawing.Size(20, 20)
        Me.btnPDF.TabIndex = 15
        Me.btnPDF.TextAlign = SipSimpleButton.SipButtonTextAlign.left
        Me.btnPDF.ToolTip = "Download PDF"
        Me.btnPDF.UseFixedBackColor = True
        Me.btnPDF.Visible = False
        '
        'Panel4
        '
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel4.Location = New System.Drawing.Point(277, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(10, 20)
        Me.Panel4.TabIndex = 14
        '
        'btnCopyImg
        '
        Me.btnCopyImg.AllowDrag = False
        Me.btnCopyImg.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnCopyImg.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnCopyImg.ButtonStyle = SipSimpleButton.SipSimpleButtonStyle.copy
        Me.btnCopyImg.ButtonText = ""
        Me.btnCopyImg.Checked = False
        Me.btnCopyImg.ColorStyle = Constants.Colors.ColorStyle.blue
        Me.btnCopyImg.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnCopyImg.DrawEdge = True
        Me.btnCopyImg.FixedBackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnCopyImg.FixedMStat = Constants.MouseState.none
        Me.btnCopyImg.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.btnCopyImg.GlowEnabled = False
        Me.btnCopyImg.Image = Nothing
        Me.btnCopyImg.ImageAlign = SipSimpleButton.SipButtonImageAlign.left
        Me.btnCopyImg.IsForToolStrip = True
        Me.btnCopyImg.Location = New System.Drawing.Point(257, 0)
        Me.btnCopyImg.Name = "btnCopyImg"
        Me.btnCopyImg.PaintBorder = True
        Me.btnCopyImg.ShowFocus = True
        Me.btnCopyImg.Size = New System.Drawing.Size(20, 20)
        Me.btnCopyImg.TabIndex = 12
        Me.btnCopyImg.TextAlign = SipSimpleButton.SipButtonTextAlign.left
        Me.btnCopyImg.ToolTip = "Copy image to clipboard"
        Me.btnCopyImg.UseFixedBackColor = True
        '
        'btnSaveTiff
        '
        Me.btnSaveTiff.AllowDrag = False
        Me.btnSaveTiff.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnSaveTiff.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnSaveTiff.ButtonStyle = SipSimpleButton.SipSimpleButtonStyle.save
        Me.btnSaveTiff.ButtonText = ""
        Me.btnSaveTiff.Checked = False
        Me.btnSaveTiff.ColorStyle = Constants.Colors.ColorStyle.blue
        Me.btnSaveTiff.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnSaveTiff.DrawEdge = True
        Me.btnSaveTiff.FixedBackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnSaveTiff.FixedMStat = Constants.MouseState.none
        Me.btnSaveTiff.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.btnSaveTiff.GlowEnabled = False
        Me.btnSaveTiff.Image = Nothing
        Me.btnSaveTiff.ImageAlign = SipSimpleButton.SipButtonImageAlign.left
        Me.btnSaveTiff.IsForToolStrip = True
        Me.btnSaveTiff.Location = New System.Drawing.Point(237, 0)
        Me.btnSaveTiff.Name = "btnSaveTiff"
        Me.btnSaveTiff.PaintBorder = True
        Me.btnSaveTiff.ShowFocus = True
        Me.btnSaveTiff.Size = New System.Drawing.Size(20, 20)
        Me.btnSaveTiff.TabIndex = 11
        Me.btnSaveTiff.TextAlign = SipSimpleButton.SipButtonTextAlign.left
        Me.btnSaveTiff.ToolTip = "save"
        Me.btnSaveTiff.UseFixedBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel3.Location = New System.Drawing.Point(227, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(10, 20)
        Me.Panel3.TabIndex = 10
        '
        'btnRotateRight
        '
        Me.btnRotateRight.AllowDrag = False
        Me.btnRotateRight.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnRotateRight.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnRotateRight.ButtonStyle = SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnRotateRight.ButtonText = ""
        Me.btnRotateRight.Checked = False
        Me.btnRotateRight.ColorStyle = Constants.Colors.ColorStyle.blue
        Me.btnRotateRight.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnRotateRight.DrawEdge = True
        Me.btnRotateRight.FixedBackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnRotateRight.FixedMStat = Constants.MouseState.none
        Me.btnRotateRight.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.btnRotateRight.GlowEnabled = False
        Me.btnRotateRight.Image = My.Resources.Resources.rotateRight
        Me.btnRotateRight.ImageAlign = SipSimpleButton.SipButtonImageAlign.left
        Me.btnRotateRight.IsForToolStrip = True
        Me.btnRotateRight.Location = New System.Drawing.Point(207, 0)
        Me.btnRotateRight.Name = "btnRotateRight"
        Me.btnRotateRight.PaintBorder = True
        Me.btnRotateRight.ShowFocus = True
        Me.btnRotateRight.Size = New System.Drawing.Size(20, 20)
        Me.btnRotateRight.TabIndex = 9
        Me.btnRotateRight.TextAlign = SipSimpleButton.SipButtonTextAlign.left
        Me.btnRotateRight.ToolTip = ""
        Me.btnRotateRight.UseFixedBackColor = True
        '
        'btnRotateLeft
        '
        Me.btnRotateLeft.AllowDrag = False
        Me.btnRotateLeft.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnRotateLeft.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnRotateLeft.ButtonStyle = SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnRotateLeft.ButtonText = ""
        Me.btnRotateLeft.Checked = False
        Me.btnRotateLeft.ColorStyle = Constants.Colors.ColorStyle.blue
        Me.btnRotateLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnRotateLeft.DrawEdge = True
        Me.btnRotateLeft.FixedBackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnRotateLeft.FixedMStat = Constants.MouseState.none
        Me.btnRotateLeft.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.btnRotateLeft.GlowEnabled = False
        Me.btnRotateLeft.Image = My.Resources.Resources.rotateLeft
        Me.btnRotateLeft.ImageAlign = SipSimpleButton.SipButtonImageAlign.left
        Me.btnRotateLeft.IsForToolStrip = True
        Me.btnRotateLeft.Location = New System.Drawing.Point(187, 0)
        Me.btnRotateLeft.Name = "btnRotateLeft"
        Me.btnRotateLeft.PaintBorder = True
        Me.btnRotateLeft.ShowFocus = True
        Me.btnRotateLeft.Size = New System.Drawing.Size(20, 20)
        Me.btnRotateLeft.TabIndex = 8
        Me.btnRotateLeft.TextAlign = SipSimpleButton.SipButtonTextAlign.left
        Me.btnRotateLeft.ToolTip = ""
        Me.btnRotateLeft.UseFixedBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel2.Location = New System.Drawing.Point(177, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(10, 20)
        Me.Panel2.TabIndex = 7
        '
        'btnLast
        '
        Me.btnLast.AllowDrag = False
        Me.btnLast.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnLast.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnLast.ButtonStyle = SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnLast.ButtonText = ">>"
        Me.btnLast.Checked = False
        Me.btnLast.ColorStyle = Constants.Colors.ColorStyle.blue
        Me.btnLast.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnLast.DrawEdge = True
        Me.btnLast.FixedBackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnLast.FixedMStat = Constants.MouseState.none
        Me.btnLast.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.btnLast.GlowEnabled = False
        Me.btnLast.Image = Nothing
        Me.btnLast.ImageAlign = SipSimpleButton.SipButtonImageAlign.left
        Me.btnLast.IsForToolStrip = True
        Me.btnLast.Location = New System.Drawing.Point(149, 0)
        Me.btnLast.Name = "btnLast"
        Me.btnLast.PaintBorder = True
        Me.btnLast.ShowFocus = True
        Me.btnLast.Size = New System.Drawing.Size(28, 20)
        Me.btnLast.TabIndex = 6
        Me.btnLast.Text = ">>"
        Me.btnLast.TextAlign = SipSimpleButton.SipButtonTextAlign.left
        Me.btnLast.ToolTip = ""
        Me.btnLast.UseFixedBackColor = True
        '
        'btnForward
        '
        Me.btnForward.AllowDrag = False
        Me.btnForward.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnForward.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnForward.ButtonStyle = SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnForward.ButtonText = ">"
        Me.btnForward.Checked = False
        Me.btnForward.ColorStyle = Constants.Colors.ColorStyle.blue
        Me.btnForward.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnForward.DrawEdge = True
        Me.btnForward.FixedBackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnForward.FixedMStat = Constants.MouseState.none
        Me.btnForward.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.btnForward.GlowEnabled = False
        Me.btnForward.Image = Nothing
        Me.btnForward.ImageAlign = SipSimpleButton.SipButtonImageAlign.left
        Me.btnForward.IsForToolStrip = True
        Me.btnForward.Location = New System.Drawing.Point(130, 0)
        Me.btnForward.Name = "btnForward"
        Me.btnForward.PaintBorder = True
        Me.btnForward.ShowFocus = True
        Me.btnForward.Size = New System.Drawing.Size(19, 20)
        Me.btnForward.TabIndex = 5
        Me.btnForward.Text = ">"
        Me.btnForward.TextAlign = SipSimpleButton.SipButtonTextAlign.left
        Me.btnForward.ToolTip = ""
        Me.btnForward.UseFixedBackColor = True
        '
        'lblCount
        '
        Me.lblCount.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblCount.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblCount.Location = New System.Drawing.Point(100, 0)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(30, 20)
        Me.lblCount.TabIndex = 4
        Me.lblCount.Text = "0"
        Me.lblCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label2.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Label2.Location = New System.Drawing.Point(77, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(23, 20)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "of"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblActPos
        '
        Me.lblActPos.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblActPos.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblActPos.Location = New System.Drawing.Point(47, 0)
        Me.lblActPos.Name = "lblActPos"
        Me.lblActPos.Size = New System.Drawing.Size(30, 20)
        Me.lblActPos.TabIndex = 2
        Me.lblActPos.Text = "0"
        Me.lblActPos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnBack
        '
        Me.btnBack.AllowDrag = False
        Me.btnBack.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnBack.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnBack.ButtonStyle = SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnBack.ButtonText = "<"
        Me.btnBack.Checked = False
        Me.btnBack.ColorStyle = Constants.Colors.ColorStyle.blue
        Me.btnBack.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnBack.DrawEdge = True
        Me.btnBack.FixedBackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnBack.FixedMStat = Constants.MouseState.none
        Me.btnBack.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.btnBack.GlowEnabled = False
        Me.btnBack.Image = Nothing
        Me.btnBack.ImageAlign = SipSimpleButton.SipButtonImageAlign.left
        Me.btnBack.IsForToolStrip = True
        Me.btnBack.Location = New System.Drawing.Point(28, 0)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.PaintBorder = True
        Me.btnBack.ShowFocus = True
        Me.btnBack.Size = New System.Drawing.Size(19, 20)
        Me.btnBack.TabIndex = 1
        Me.btnBack.Text = "<"
        Me.btnBack.TextAlign = SipSimpleButton.SipButtonTextAlign.left
        Me.btnBack.ToolTip = ""
        Me.btnBack.UseFixedBackColor = True
        '
        'btnFirst
        '
        Me.btnFirst.AllowDrag = False
        Me.btnFirst.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnFirst.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnFirst.ButtonStyle = SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnFirst.ButtonText = "<<"
        Me.btnFirst.Checked = False
        Me.btnFirst.ColorStyle = Constants.Colors.ColorStyle.blue
        Me.btnFirst.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnFirst.DrawEdge = True
        Me.btnFirst.FixedBackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnFirst.FixedMStat = Constants.MouseState.none
        Me.btnFirst.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.btnFirst.GlowEnabled = False
        Me.btnFirst.Image = Nothing
        Me.btnFirst.ImageAlign = SipSimpleButton.SipButtonImageAlign.left
        Me.btnFirst.IsForToolStrip = True
        Me.btnFirst.Location = New System.Drawing.Point(0, 0)
        Me.btnFirst.Name = "btnFirst"
        Me.btnFirst.PaintBorder = True
        Me.btnFirst.ShowFocus = True
        Me.btnFirst.Size = New System.Drawing.Size(28, 20)
        Me.btnFirst.TabIndex = 0
        Me.btnFirst.Text = "<<"
        Me.btnFirst.TextAlign = SipSimpleButton.SipButtonTextAlign.left
        Me.btnFirst.ToolTip = ""
        Me.btnFirst.UseFixedBackColor = True
        '
        'pnlShowAllBtn
        '
        Me.pnlShowAllBtn.BackColor = System.Drawing.Color.White
        Me.pnlShowAllBtn.Controls.Add(Me.btnShowAllBtn)
        Me.pnlShowAllBtn.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlShowAllBtn.Location = New System.Drawing.Point(0, 436)
        Me.pnlShowAllBtn.Name = "pnlShowAllBtn"
        Me.pnlShowAllBtn.Size = New System.Drawing.Size(354, 20)
        Me.pnlShowAllBtn.TabIndex = 1
        Me.pnlShowAllBtn.Visible = False
        '
        'btnShowAllBtn
        '
        Me.btnShowAllBtn.AllowDrag = False
        Me.btnShowAllBtn.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnShowAllBtn.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnShowAllBtn.ButtonStyle = SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnShowAllBtn.ButtonText = ">"
        Me.btnShowAllBtn.Checked = False
        Me.btnShowAllBtn.ColorStyle = Constants.Colors.ColorStyle.blue
        Me.btnShowAllBtn.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnShowAllBtn.DrawEdge = True
        Me.btnShowAllBtn.FixedBackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnShowAllBtn.FixedMStat = Constants.MouseState.none
        Me.btnShowAllBtn.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.btnShowAllBtn.GlowEnabled = False
        Me.btnShowAllBtn.Image = Nothing
        Me.btnShowAllBtn.ImageAlign = SipSimpleButton.SipButtonImageAlign.left
        Me.btnShowAllBtn.IsForToolStrip = True
        Me.btnShowAllBtn.Location = New System.Drawing.Point(0, 0)
        Me.btnShowAllBtn.Name = "btnShowAllBtn"
        Me.btnShowAllBtn.PaintBorder = True
        Me.btnShowAllBtn.ShowFocus = True
        Me.btnShowAllBtn.Size = New System.Drawing.Size(28, 20)
        Me.btnShowAllBtn.TabIndex = 6
        Me.btnShowAllBtn.Text = "->"
        Me.btnShowAllBtn.TextAlign = SipSimpleButton.SipButtonTextAlign.left
        Me.btnShowAllBtn.ToolTip = ""
        Me.btnShowAllBtn.UseFixedBackColor = True
        '
        'picImage
        '
        Me.picImage.BackColor = System.Drawing.Color.White
        Me.picImage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picImage.Location = New System.Drawing.Point(0, 0)
        Me.picImage.Name = "picImage"
        Me.picImage.Size = New System.Drawing.Size(354, 436)
        Me.picImage.TabIndex = 1
        '
        'Panel5
        '
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel5.Location = New System.Drawing.Point(307, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(10, 20)
        Me.Panel5.TabIndex = 16
        '
        'MultipageImage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.picImage)
        Me.Controls.Add(Me.pnlShowAllBtn)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "MultipageImage"
        Me.Size = New System.Drawing.Size(354, 476)
        Me.Panel1.ResumeLayout(False)
        CType(Me.btnPDF, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnCopyImg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnSaveTiff, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnRotateRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnRotateLeft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnLast, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnForward, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnBack, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnFirst, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlShowAllBtn.ResumeLayout(False)
        CType(Me.btnShowAllBtn, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents picImage As ZoomableImage
    Friend WithEvents btnFirst As SipToolStripButtonControl
    Friend WithEvents btnCopyImg As SipToolStripButtonControl
    Friend WithEvents btnSaveTiff As SipToolStripButtonControl
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnRotateRight As SipToolStripButtonControl
    Friend WithEvents btnRotateLeft As SipToolStripButtonControl
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btnLast As SipToolStripButtonControl
    Friend WithEvents btnForward As SipToolStripButtonControl
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblActPos As System.Windows.Forms.Label
    Friend WithEvents btnBack As SipToolStripButtonControl
    Public WithEvents btnShowAllBtn As SipToolStripButtonControl
    Public WithEvents pnlShowAllBtn As System.Windows.Forms.Panel
    Friend WithEvents prgBar As SipProgressBar
    Friend WithEvents btnPDF As SipToolStripButtonControl
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel

End Class
End Namespace
