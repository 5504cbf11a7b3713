Partial Class FormPatentView
    Inherits RentaRia.InavBaseForm

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.txtPatentInfo = New Common.Controls.SipFlatTextBox()
        Me.pnlLwrDistanceBar = New System.Windows.Forms.Panel()
        Me.tableLayoutFiledPub = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlDocNo = New System.Windows.Forms.TableLayoutPanel()
        Me.LabelDocNo = New RentaRia.LabelExt()
        Me.picDocNoIco = New System.Windows.Forms.PictureBox()
        Me.pnlIcons = New System.Windows.Forms.Panel()
        Me.picDocLink = New System.Windows.Forms.PictureBox()
        Me.picDownloadPdf = New System.Windows.Forms.PictureBox()
        Me.picLegStat = New System.Windows.Forms.PictureBox()
        Me.HostLoadingCircle = New System.Windows.Forms.Integration.ElementHost()
        Me.LoadingCircleTrans = New WPFCommon.LoadingCircle()
        Me.pnlTranslation = New System.Windows.Forms.Panel()
        Me.btnTranslation = New System.Windows.Forms.Button()
        Me.pnlToolButtons = New System.Windows.Forms.Panel()
        Me.btnDocComment = New System.Windows.Forms.Button()
        Me.btnKeywordsMenu = New System.Windows.Forms.Button()
        Me.btnHLMenu = New System.Windows.Forms.Button()
        Me.btnFTLG = New System.Windows.Forms.Button()
        Me.contextMenuStripFTLG = New System.Windows.Forms.ContextMenuStrip()
        Me.lblFiled = New System.Windows.Forms.Label()
        Me.txtFiled = New System.Windows.Forms.RichTextBox()
        Me.lblPub = New System.Windows.Forms.Label()
        Me.txtPublished = New System.Windows.Forms.RichTextBox()
        Me.lblOpposition = New System.Windows.Forms.Label()
        Me.txtOpposition = New System.Windows.Forms.RichTextBox()
        Me.lblIpc = New System.Windows.Forms.Label()
        Me.lstIpc = New System.Windows.Forms.ComboBox()
        Me.lstCpc = New System.Windows.Forms.ComboBox()
        Me.btnIPCToSearch = New System.Windows.Forms.Button()
        Me.lblApplicant = New System.Windows.Forms.Label()
        Me.lstApplicant = New System.Windows.Forms.ComboBox()
        Me.btnAppToSearch = New System.Windows.Forms.Button()
        Me.lblInventor = New System.Windows.Forms.Label()
        Me.lstInventor = New System.Windows.Forms.ComboBox()
        Me.btnInvToSearch = New System.Windows.Forms.Button()
        Me.pnlDistanceBar = New System.Windows.Forms.Panel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripDropDownButton()
        Me.splitDocCmt = New System.Windows.Forms.Splitter()
        Me.CommentArea = New System.Windows.Forms.TableLayoutPanel()
        Me.btnSaveAddFld = New RentaRia.ButtonExt()
        Me.btnCnclAddFld = New RentaRia.ButtonExt()
        Me.lblAddFldTab = New System.Windows.Forms.Label()
        Me.tabAddFld = New DownloadArea.AddFldTable()
        Me.PanelEvaluation = New System.Windows.Forms.TableLayoutPanel()
        Me.lblDocCmtStat = New RentaRia.LabelExt()
        Me.cboDocCmtStat = New RentaRia.ImageComboBoxExt()
        Me.txtBoxComment = New Common.Controls.GreyedTextBox()
        Me.mnuLine = New System.Windows.Forms.Panel()
        Me.pnlTopRight = New System.Windows.Forms.Panel()
        Me.splitRight = New System.Windows.Forms.SplitContainer()
        Me.picImage = New Common.Controls.MultipageImage()
        Me.prgImg = New Common.Controls.SipProgressBar()
        Me.picMosaic = New Common.Controls.MosaicView()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.pnlTaskItemCtrls = New System.Windows.Forms.Panel()
        Me.btnReadNotRel = New RentaRia.ToolStripButtonExt()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.btnShowAddFld = New System.Windows.Forms.ToolStripButton()
        Me.btnSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnSgtAssign = New System.Windows.Forms.ToolStripButton()
        Me.btnSep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnUp = New System.Windows.Forms.ToolStripButton()
        Me.btnDown = New System.Windows.Forms.ToolStripButton()
        Me.btnSep4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnSep5 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnWorkFlowHistory = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabelFiled = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripTextFiled = New System.Windows.Forms.ToolStripTextBox()
        Me.lblTranslateTo = New System.Windows.Forms.Label()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.pnlBottomBar = New System.Windows.Forms.Panel()
        Me.pnlLeft = New System.Windows.Forms.Panel()
        Me.btnTaskCmtInfo = New System.Windows.Forms.ToolStripButton()
        Me.btnTaskInfo = New System.Windows.Forms.ToolStripButton()
        Me.txtDocCmt = New Common.Controls.GreyedTextBox()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        Me.tableLayoutFiledPub.SuspendLayout()
        Me.pnlDocNo.SuspendLayout()
        CType(Me.picDocNoIco, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlIcons.SuspendLayout()
        CType(Me.picDocLink, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picDownloadPdf, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLegStat, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTranslation.SuspendLayout()
        Me.pnlToolButtons.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.CommentArea.SuspendLayout()
        Me.PanelEvaluation.SuspendLayout()
        CType(Me.txtBoxComment, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTopRight.SuspendLayout()
        CType(Me.splitRight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitRight.Panel1.SuspendLayout()
        Me.splitRight.Panel2.SuspendLayout()
        Me.splitRight.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.pnlBottomBar.SuspendLayout()
        CType(Me.txtDocCmt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'splitMain
        '
        Me.splitMain.BackColor = System.Drawing.Color.White
        Me.splitMain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.Location = New System.Drawing.Point(6, 0)
        Me.splitMain.Name = "splitMain"
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.txtPatentInfo)
        Me.splitMain.Panel1.Controls.Add(Me.pnlLwrDistanceBar)
        Me.splitMain.Panel1.Controls.Add(Me.tableLayoutFiledPub)
        Me.splitMain.Panel1.Controls.Add(Me.pnlDistanceBar)
        Me.splitMain.Panel1.Controls.Add(Me.ToolStrip1)
        Me.splitMain.Panel1.Controls.Add(Me.splitDocCmt)
        Me.splitMain.Panel1.Controls.Add(Me.CommentArea)
        Me.splitMain.Panel1.Controls.Add(Me.mnuLine)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.pnlTopRight)
        Me.splitMain.Size = New System.Drawing.Size(1119, 742)
        Me.splitMain.SplitterDistance = 800
        Me.splitMain.SplitterWidth = 5
        Me.splitMain.TabIndex = 21
        '
        'txtPatentInfo
        '
        Me.txtPatentInfo.AutomatikScrollManagment = True
        Me.txtPatentInfo.AutoSize = True
        Me.txtPatentInfo.AutoUpdateLinks = True
        Me.txtPatentInfo.BackColor = System.Drawing.SystemColors.Window
        Me.txtPatentInfo.BorderColor = System.Drawing.Color.Black
        Me.txtPatentInfo.DetectUrls = True
        Me.txtPatentInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPatentInfo.DrawBorder = False
        Me.txtPatentInfo.HideSelection = False
        Me.txtPatentInfo.Location = New System.Drawing.Point(0, 143)
        Me.txtPatentInfo.Margin = New System.Windows.Forms.Padding(0)
        Me.txtPatentInfo.Multiline = True
        Me.txtPatentInfo.Name = "txtPatentInfo"
        Me.txtPatentInfo.ReadOnly = False
        Me.txtPatentInfo.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\nouicompat\deflang1031{\fonttbl{\f0\fnil\fcharset0 V" &
    "erdana;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "{\*\generator Riched20 10.0.19041}\viewkind4\uc1 " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\pard\f0\fs17\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.txtPatentInfo.ScrollBars = Common.Controls.SipFlatTextBox.SipScrollBars.Both
        Me.txtPatentInfo.ScrollEnabled = True
        Me.txtPatentInfo.ScrollPosition = 0
        Me.txtPatentInfo.SelectedRtf = ""
        Me.txtPatentInfo.SelectedText = ""
        Me.txtPatentInfo.SelectionBackColor = System.Drawing.Color.White
        Me.txtPatentInfo.SelectionColor = System.Drawing.Color.Black
        Me.txtPatentInfo.SelectionFont = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPatentInfo.SelectionLength = 0
        Me.txtPatentInfo.SelectionStart = 0
        Me.txtPatentInfo.SimpleSearchEnabled = False
        Me.txtPatentInfo.Size = New System.Drawing.Size(798, 442)
        Me.txtPatentInfo.TabIndex = 23
        Me.txtPatentInfo.TextBoxWhiteBorder = 3
        Me.txtPatentInfo.TextChangeEventActive = True
        Me.txtPatentInfo.ZoomFactor = 1.0!
        '
        'pnlLwrDistanceBar
        '
        Me.pnlLwrDistanceBar.BackColor = System.Drawing.Color.DimGray
        Me.pnlLwrDistanceBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLwrDistanceBar.Location = New System.Drawing.Point(0, 141)
        Me.pnlLwrDistanceBar.Name = "pnlLwrDistanceBar"
        Me.pnlLwrDistanceBar.Size = New System.Drawing.Size(798, 2)
        Me.pnlLwrDistanceBar.TabIndex = 12
        '
        'tableLayoutFiledPub
        '
        Me.tableLayoutFiledPub.AutoSize = True
        Me.tableLayoutFiledPub.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.tableLayoutFiledPub.ColumnCount = 7
        Me.tableLayoutFiledPub.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tableLayoutFiledPub.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 17.0!))
        Me.tableLayoutFiledPub.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.0!))
        Me.tableLayoutFiledPub.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.0!))
        Me.tableLayoutFiledPub.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tableLayoutFiledPub.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tableLayoutFiledPub.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.0!))
        Me.tableLayoutFiledPub.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tableLayoutFiledPub.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 17.0!))
        Me.tableLayoutFiledPub.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.0!))
        Me.tableLayoutFiledPub.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.0!))
        Me.tableLayoutFiledPub.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tableLayoutFiledPub.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tableLayoutFiledPub.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.0!))
        Me.tableLayoutFiledPub.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tableLayoutFiledPub.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 17.0!))
        Me.tableLayoutFiledPub.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.0!))
        Me.tableLayoutFiledPub.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.0!))
        Me.tableLayoutFiledPub.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tableLayoutFiledPub.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tableLayoutFiledPub.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.0!))
        Me.tableLayoutFiledPub.Controls.Add(Me.pnlDocNo, 0, 0)
        Me.tableLayoutFiledPub.Controls.Add(Me.pnlIcons, 1, 0)
        Me.tableLayoutFiledPub.Controls.Add(Me.HostLoadingCircle, 2, 0)
        Me.tableLayoutFiledPub.Controls.Add(Me.pnlTranslation, 3, 0)
        Me.tableLayoutFiledPub.Controls.Add(Me.pnlToolButtons, 4, 0)
        Me.tableLayoutFiledPub.Controls.Add(Me.lblFiled, 0, 1)
        Me.tableLayoutFiledPub.Controls.Add(Me.txtFiled, 1, 1)
        Me.tableLayoutFiledPub.Controls.Add(Me.lblPub, 3, 1)
        Me.tableLayoutFiledPub.Controls.Add(Me.txtPublished, 4, 1)
        Me.tableLayoutFiledPub.Controls.Add(Me.lblOpposition, 0, 2)
        Me.tableLayoutFiledPub.Controls.Add(Me.txtOpposition, 1, 2)
        Me.tableLayoutFiledPub.Controls.Add(Me.lblIpc, 3, 2)
        Me.tableLayoutFiledPub.Controls.Add(Me.lstIpc, 4, 2)
        Me.tableLayoutFiledPub.Controls.Add(Me.lstCpc, 5, 2)
        Me.tableLayoutFiledPub.Controls.Add(Me.btnIPCToSearch, 6, 2)
        Me.tableLayoutFiledPub.Controls.Add(Me.lblApplicant, 0, 3)
        Me.tableLayoutFiledPub.Controls.Add(Me.lstApplicant, 1, 3)
        Me.tableLayoutFiledPub.Controls.Add(Me.btnAppToSearch, 2, 3)
        Me.tableLayoutFiledPub.Controls.Add(Me.lblInventor, 3, 3)
        Me.tableLayoutFiledPub.Controls.Add(Me.lstInventor, 4, 3)
        Me.tableLayoutFiledPub.Controls.Add(Me.btnInvToSearch, 6, 3)
        Me.tableLayoutFiledPub.Dock = System.Windows.Forms.DockStyle.Top
        Me.tableLayoutFiledPub.Location = New System.Drawing.Point(0, 28)
        Me.tableLayoutFiledPub.Margin = New System.Windows.Forms.Padding(0)
        Me.tableLayoutFiledPub.Name = "tableLayoutFiledPub"
        Me.tableLayoutFiledPub.RowCount = 4
        Me.tableLayoutFiledPub.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutFiledPub.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutFiledPub.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutFiledPub.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutFiledPub.Size = New System.Drawing.Size(798, 113)
        Me.tableLayoutFiledPub.TabIndex = 4
        '
        'pnlDocNo
        '
        Me.pnlDocNo.AutoSize = True
        Me.pnlDocNo.BackColor = System.Drawing.Color.Transparent
        Me.pnlDocNo.ColumnCount = 2
        Me.pnlDocNo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlDocNo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlDocNo.Controls.Add(Me.LabelDocNo, 1, 0)
        Me.pnlDocNo.Controls.Add(Me.picDocNoIco, 0, 0)
        Me.pnlDocNo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDocNo.Location = New System.Drawing.Point(3, 3)
        Me.pnlDocNo.Name = "pnlDocNo"
        Me.pnlDocNo.RowCount = 1
        Me.pnlDocNo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.pnlDocNo.Size = New System.Drawing.Size(153, 29)
        Me.pnlDocNo.TabIndex = 0
        '
        'LabelDocNo
        '
        Me.LabelDocNo.BackColor = System.Drawing.Color.Transparent
        Me.LabelDocNo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LabelDocNo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelDocNo.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.LabelDocNo.ForeColor = System.Drawing.Color.Blue
        Me.LabelDocNo.Location = New System.Drawing.Point(29, 6)
        Me.LabelDocNo.Margin = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.LabelDocNo.Name = "LabelDocNo"
        Me.LabelDocNo.Size = New System.Drawing.Size(124, 13)
        Me.LabelDocNo.TabIndex = 27
        Me.LabelDocNo.Text = "DE 0000000 A"
        Me.LabelDocNo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'picDocNoIco
        '
        Me.picDocNoIco.Dock = System.Windows.Forms.DockStyle.Left
        Me.picDocNoIco.Location = New System.Drawing.Point(0, 0)
        Me.picDocNoIco.Margin = New System.Windows.Forms.Padding(0)
        Me.picDocNoIco.Name = "picDocNoIco"
        Me.picDocNoIco.Size = New System.Drawing.Size(29, 29)
        Me.picDocNoIco.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picDocNoIco.TabIndex = 45
        Me.picDocNoIco.TabStop = False
        '
        'pnlIcons
        '
        Me.pnlIcons.BackColor = System.Drawing.Color.Transparent
        Me.pnlIcons.Controls.Add(Me.picDocLink)
        Me.pnlIcons.Controls.Add(Me.picDownloadPdf)
        Me.pnlIcons.Controls.Add(Me.picLegStat)
        Me.pnlIcons.Location = New System.Drawing.Point(162, 3)
        Me.pnlIcons.Name = "pnlIcons"
        Me.pnlIcons.Size = New System.Drawing.Size(129, 29)
        Me.pnlIcons.TabIndex = 0
        '
        'picDocLink
        '
        Me.picDocLink.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picDocLink.Dock = System.Windows.Forms.DockStyle.Left
        Me.picDocLink.Image = My.Resources.Resources.File_Light_20
        Me.picDocLink.Location = New System.Drawing.Point(60, 0)
        Me.picDocLink.Margin = New System.Windows.Forms.Padding(0)
        Me.picDocLink.Name = "picDocLink"
        Me.picDocLink.Size = New System.Drawing.Size(30, 29)
        Me.picDocLink.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picDocLink.TabIndex = 44
        Me.picDocLink.TabStop = False
        '
        'picDownloadPdf
        '
        Me.picDownloadPdf.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picDownloadPdf.Dock = System.Windows.Forms.DockStyle.Left
        Me.picDownloadPdf.Image = My.Resources.Resources.PDF_20
        Me.picDownloadPdf.Location = New System.Drawing.Point(30, 0)
        Me.picDownloadPdf.Margin = New System.Windows.Forms.Padding(0)
        Me.picDownloadPdf.Name = "picDownloadPdf"
        Me.picDownloadPdf.Size = New System.Drawing.Size(30, 29)
        Me.picDownloadPdf.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picDownloadPdf.TabIndex = 40
        Me.picDownloadPdf.TabStop = False
        '
        'picLegStat
        '
        Me.picLegStat.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picLegStat.Dock = System.Windows.Forms.DockStyle.Left
        Me.picLegStat.Location = New System.Drawing.Point(0, 0)
        Me.picLegStat.Margin = New System.Windows.Forms.Padding(0)
        Me.picLegStat.Name = "picLegStat"
        Me.picLegStat.Size = New System.Drawing.Size(30, 29)
        Me.picLegStat.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picLegStat.TabIndex = 39
        Me.picLegStat.TabStop = False
        '
        'HostLoadingCircle
        '
        Me.HostLoadingCircle.BackColor = System.Drawing.Color.Transparent
        Me.HostLoadingCircle.Dock = System.Windows.Forms.DockStyle.Right
        Me.HostLoadingCircle.Location = New System.Drawing.Point(295, 0)
        Me.HostLoadingCircle.Margin = New System.Windows.Forms.Padding(0)
        Me.HostLoadingCircle.Name = "HostLoadingCircle"
        Me.HostLoadingCircle.Size = New System.Drawing.Size(30, 35)
        Me.HostLoadingCircle.TabIndex = 47
        Me.HostLoadingCircle.Text = "ElementHost1"
        Me.HostLoadingCircle.Visible = False
        Me.HostLoadingCircle.Child = Me.LoadingCircleTrans
        '
        'pnlTranslation
        '
        Me.pnlTranslation.BackColor = System.Drawing.Color.Transparent
        Me.pnlTranslation.Controls.Add(Me.btnTranslation)
        Me.pnlTranslation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTranslation.Location = New System.Drawing.Point(326, 3)
        Me.pnlTranslation.Margin = New System.Windows.Forms.Padding(1, 3, 3, 3)
        Me.pnlTranslation.Name = "pnlTranslation"
        Me.pnlTranslation.Size = New System.Drawing.Size(115, 29)
        Me.pnlTranslation.TabIndex = 1
        '
        'btnTranslation
        '
        Me.btnTranslation.AutoEllipsis = True
        Me.btnTranslation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnTranslation.Location = New System.Drawing.Point(0, 0)
        Me.btnTranslation.Margin = New System.Windows.Forms.Padding(0)
        Me.btnTranslation.Name = "btnTranslation"
        Me.btnTranslation.Size = New System.Drawing.Size(115, 29)
        Me.btnTranslation.TabIndex = 48
        Me.btnTranslation.Text = "Translation"
        Me.btnTranslation.UseVisualStyleBackColor = False
        Me.btnTranslation.Visible = False
        '
        'pnlToolButtons
        '
        Me.pnlToolButtons.BackColor = System.Drawing.Color.Transparent
        Me.tableLayoutFiledPub.SetColumnSpan(Me.pnlToolButtons, 2)
        Me.pnlToolButtons.Controls.Add(Me.btnDocComment)
        Me.pnlToolButtons.Controls.Add(Me.btnKeywordsMenu)
        Me.pnlToolButtons.Controls.Add(Me.btnHLMenu)
        Me.pnlToolButtons.Controls.Add(Me.btnFTLG)
        Me.pnlToolButtons.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlToolButtons.Location = New System.Drawing.Point(444, 3)
        Me.pnlToolButtons.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.pnlToolButtons.Name = "pnlToolButtons"
        Me.pnlToolButtons.Size = New System.Drawing.Size(315, 29)
        Me.pnlToolButtons.TabIndex = 1
        '
        'btnDocComment
        '
        Me.btnDocComment.BackColor = System.Drawing.Color.Transparent
        Me.btnDocComment.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnDocComment.Image = My.Resources.Resources.Edit_16
        Me.btnDocComment.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDocComment.Location = New System.Drawing.Point(120, 0)
        Me.btnDocComment.Margin = New System.Windows.Forms.Padding(0)
        Me.btnDocComment.Name = "btnDocComment"
        Me.btnDocComment.Size = New System.Drawing.Size(30, 29)
        Me.btnDocComment.TabIndex = 36
        Me.btnDocComment.UseVisualStyleBackColor = False
        '
        'btnKeywordsMenu
        '
        Me.btnKeywordsMenu.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnKeywordsMenu.Image = My.Resources.Resources.WordStat
        Me.btnKeywordsMenu.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnKeywordsMenu.Location = New System.Drawing.Point(90, 0)
        Me.btnKeywordsMenu.Margin = New System.Windows.Forms.Padding(0)
        Me.btnKeywordsMenu.Name = "btnKeywordsMenu"
        Me.btnKeywordsMenu.Size = New System.Drawing.Size(30, 29)
        Me.btnKeywordsMenu.TabIndex = 36
        Me.btnKeywordsMenu.Visible = False
        '
        'btnHLMenu
        '
        Me.btnHLMenu.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnHLMenu.Image = My.Resources.Resources.HL
        Me.btnHLMenu.Location = New System.Drawing.Point(60, 0)
        Me.btnHLMenu.Margin = New System.Windows.Forms.Padding(0)
        Me.btnHLMenu.Name = "btnHLMenu"
        Me.btnHLMenu.Size = New System.Drawing.Size(30, 29)
        Me.btnHLMenu.TabIndex = 33
        '
        'btnFTLG
        '
        Me.btnFTLG.AutoSize = True
        Me.btnFTLG.BackColor = System.Drawing.Color.Transparent
        Me.btnFTLG.ContextMenuStrip = Me.contextMenuStripFTLG
        Me.btnFTLG.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnFTLG.Enabled = False
        Me.btnFTLG.Image = My.Resources.Resources.SortArrowD
        Me.btnFTLG.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnFTLG.Location = New System.Drawing.Point(0, 0)
        Me.btnFTLG.Margin = New System.Windows.Forms.Padding(0)
        Me.btnFTLG.Name = "btnFTLG"
        Me.btnFTLG.Size = New System.Drawing.Size(60, 29)
        Me.btnFTLG.TabIndex = 48
        Me.btnFTLG.Text = "N/A"
        Me.btnFTLG.UseVisualStyleBackColor = False
        '
        'contextMenuStripFTLG
        '
        Me.contextMenuStripFTLG.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.contextMenuStripFTLG.Name = "contextMenuStripFTLG"
        Me.contextMenuStripFTLG.Size = New System.Drawing.Size(61, 4)
        '
        'lblFiled
        '
        Me.lblFiled.AutoEllipsis = True
        Me.lblFiled.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblFiled.Location = New System.Drawing.Point(0, 35)
        Me.lblFiled.Margin = New System.Windows.Forms.Padding(0)
        Me.lblFiled.Name = "lblFiled"
        Me.lblFiled.Size = New System.Drawing.Size(38, 26)
        Me.lblFiled.TabIndex = 0
        Me.lblFiled.Text = "Filed:"
        Me.lblFiled.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtFiled
        '
        Me.txtFiled.AutoSize = True
        Me.txtFiled.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtFiled.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtFiled.Location = New System.Drawing.Point(159, 35)
        Me.txtFiled.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFiled.Multiline = False
        Me.txtFiled.Name = "txtFiled"
        Me.txtFiled.ReadOnly = True
        Me.txtFiled.Size = New System.Drawing.Size(135, 21)
        Me.txtFiled.TabIndex = 1
        Me.txtFiled.Text = "1970-01-01"
        '
        'lblPub
        '
        Me.lblPub.AutoEllipsis = True
        Me.lblPub.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblPub.Location = New System.Drawing.Point(325, 35)
        Me.lblPub.Margin = New System.Windows.Forms.Padding(0)
        Me.lblPub.Name = "lblPub"
        Me.lblPub.Size = New System.Drawing.Size(104, 26)
        Me.lblPub.TabIndex = 2
        Me.lblPub.Text = "Publication Date:"
        Me.lblPub.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPublished
        '
        Me.txtPublished.AutoSize = True
        Me.txtPublished.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtPublished.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPublished.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPublished.Location = New System.Drawing.Point(444, 35)
        Me.txtPublished.Margin = New System.Windows.Forms.Padding(0)
        Me.txtPublished.Multiline = False
        Me.txtPublished.Name = "txtPublished"
        Me.txtPublished.ReadOnly = True
        Me.txtPublished.Size = New System.Drawing.Size(159, 21)
        Me.txtPublished.TabIndex = 3
        Me.txtPublished.Text = ""
        '
        'lblOpposition
        '
        Me.lblOpposition.AutoEllipsis = True
        Me.lblOpposition.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblOpposition.Location = New System.Drawing.Point(0, 61)
        Me.lblOpposition.Margin = New System.Windows.Forms.Padding(0)
        Me.lblOpposition.Name = "lblOpposition"
        Me.lblOpposition.Size = New System.Drawing.Size(72, 26)
        Me.lblOpposition.TabIndex = 0
        Me.lblOpposition.Text = "Opposition:"
        Me.lblOpposition.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtOpposition
        '
        Me.txtOpposition.AutoSize = True
        Me.txtOpposition.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtOpposition.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtOpposition.Location = New System.Drawing.Point(159, 61)
        Me.txtOpposition.Margin = New System.Windows.Forms.Padding(0)
        Me.txtOpposition.Multiline = False
        Me.txtOpposition.Name = "txtOpposition"
        Me.txtOpposition.ReadOnly = True
        Me.txtOpposition.Size = New System.Drawing.Size(135, 21)
        Me.txtOpposition.TabIndex = 3
        Me.txtOpposition.Text = ""
        '
        'lblIpc
        '
        Me.lblIpc.AutoEllipsis = True
        Me.lblIpc.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblIpc.Location = New System.Drawing.Point(325, 61)
        Me.lblIpc.Margin = New System.Windows.Forms.Padding(0)
        Me.lblIpc.Name = "lblIpc"
        Me.lblIpc.Size = New System.Drawing.Size(63, 26)
        Me.lblIpc.TabIndex = 1
        Me.lblIpc.Text = "IPC/CPC:"
        Me.lblIpc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lstIpc
        '
        Me.lstIpc.BackColor = System.Drawing.Color.White
        Me.lstIpc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstIpc.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lstIpc.ItemHeight = 13
        Me.lstIpc.Location = New System.Drawing.Point(444, 61)
        Me.lstIpc.Margin = New System.Windows.Forms.Padding(0)
        Me.lstIpc.MinimumSize = New System.Drawing.Size(23, 0)
        Me.lstIpc.Name = "lstIpc"
        Me.lstIpc.Size = New System.Drawing.Size(159, 21)
        Me.lstIpc.TabIndex = 2
        '
        'lstCpc
        '
        Me.lstCpc.BackColor = System.Drawing.Color.White
        Me.lstCpc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstCpc.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lstCpc.ItemHeight = 13
        Me.lstCpc.Location = New System.Drawing.Point(603, 61)
        Me.lstCpc.Margin = New System.Windows.Forms.Padding(0)
        Me.lstCpc.MinimumSize = New System.Drawing.Size(23, 0)
        Me.lstCpc.Name = "lstCpc"
        Me.lstCpc.Size = New System.Drawing.Size(159, 21)
        Me.lstCpc.TabIndex = 3
        '
        'btnIPCToSearch
        '
        Me.btnIPCToSearch.BackColor = System.Drawing.Color.Transparent
        Me.btnIPCToSearch.FlatAppearance.BorderSize = 0
        Me.btnIPCToSearch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnIPCToSearch.Image = My.Resources.Resources.Plus_Loupe
        Me.btnIPCToSearch.Location = New System.Drawing.Point(762, 61)
        Me.btnIPCToSearch.Margin = New System.Windows.Forms.Padding(0)
        Me.btnIPCToSearch.Name = "btnIPCToSearch"
        Me.btnIPCToSearch.Size = New System.Drawing.Size(26, 26)
        Me.btnIPCToSearch.TabIndex = 4
        Me.btnIPCToSearch.UseVisualStyleBackColor = False
        '
        'lblApplicant
        '
        Me.lblApplicant.AutoEllipsis = True
        Me.lblApplicant.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblApplicant.Location = New System.Drawing.Point(0, 87)
        Me.lblApplicant.Margin = New System.Windows.Forms.Padding(0)
        Me.lblApplicant.Name = "lblApplicant"
        Me.lblApplicant.Size = New System.Drawing.Size(64, 26)
        Me.lblApplicant.TabIndex = 0
        Me.lblApplicant.Text = "Applicant:"
        Me.lblApplicant.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lstApplicant
        '
        Me.lstApplicant.BackColor = System.Drawing.Color.White
        Me.lstApplicant.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstApplicant.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lstApplicant.ItemHeight = 13
        Me.lstApplicant.Location = New System.Drawing.Point(159, 87)
        Me.lstApplicant.Margin = New System.Windows.Forms.Padding(0)
        Me.lstApplicant.MinimumSize = New System.Drawing.Size(23, 0)
        Me.lstApplicant.Name = "lstApplicant"
        Me.lstApplicant.Size = New System.Drawing.Size(135, 21)
        Me.lstApplicant.TabIndex = 1
        '
        'btnAppToSearch
        '
        Me.btnAppToSearch.BackColor = System.Drawing.Color.Transparent
        Me.btnAppToSearch.FlatAppearance.BorderSize = 0
        Me.btnAppToSearch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAppToSearch.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.btnAppToSearch.Image = My.Resources.Resources.Plus_Loupe
        Me.btnAppToSearch.Location = New System.Drawing.Point(294, 87)
        Me.btnAppToSearch.Margin = New System.Windows.Forms.Padding(0)
        Me.btnAppToSearch.Name = "btnAppToSearch"
        Me.btnAppToSearch.Size = New System.Drawing.Size(26, 26)
        Me.btnAppToSearch.TabIndex = 5
        Me.btnAppToSearch.UseVisualStyleBackColor = False
        '
        'lblInventor
        '
        Me.lblInventor.AutoEllipsis = True
        Me.lblInventor.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblInventor.Location = New System.Drawing.Point(325, 87)
        Me.lblInventor.Margin = New System.Windows.Forms.Padding(0)
        Me.lblInventor.Name = "lblInventor"
        Me.lblInventor.Size = New System.Drawing.Size(61, 26)
        Me.lblInventor.TabIndex = 3
        Me.lblInventor.Text = "Inventor:"
        Me.lblInventor.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lstInventor
        '
        Me.lstInventor.BackColor = System.Drawing.Color.White
        Me.tableLayoutFiledPub.SetColumnSpan(Me.lstInventor, 2)
        Me.lstInventor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstInventor.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lstInventor.ItemHeight = 13
        Me.lstInventor.Location = New System.Drawing.Point(444, 87)
        Me.lstInventor.Margin = New System.Windows.Forms.Padding(0)
        Me.lstInventor.MinimumSize = New System.Drawing.Size(23, 0)
        Me.lstInventor.Name = "lstInventor"
        Me.lstInventor.Size = New System.Drawing.Size(318, 21)
        Me.lstInventor.TabIndex = 2
        '
        'btnInvToSearch
        '
        Me.btnInvToSearch.BackColor = System.Drawing.Color.Transparent
        Me.btnInvToSearch.FlatAppearance.BorderSize = 0
        Me.btnInvToSearch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnInvToSearch.Image = My.Resources.Resources.Plus_Loupe
        Me.btnInvToSearch.Location = New System.Drawing.Point(762, 87)
        Me.btnInvToSearch.Margin = New System.Windows.Forms.Padding(0)
        Me.btnInvToSearch.Name = "btnInvToSearch"
        Me.btnInvToSearch.Size = New System.Drawing.Size(26, 26)
        Me.btnInvToSearch.TabIndex = 4
        Me.btnInvToSearch.UseVisualStyleBackColor = False
        '
        'pnlDistanceBar
        '
        Me.pnlDistanceBar.BackColor = System.Drawing.Color.DimGray
        Me.pnlDistanceBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDistanceBar.Location = New System.Drawing.Point(0, 26)
        Me.pnlDistanceBar.Name = "pnlDistanceBar"
        Me.pnlDistanceBar.Size = New System.Drawing.Size(798, 2)
        Me.pnlDistanceBar.TabIndex = 12
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ViewToolStripMenuItem, Me.ToolsToolStripMenuItem})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 1)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Padding = New System.Windows.Forms.Padding(0)
        Me.ToolStrip1.Size = New System.Drawing.Size(798, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.BackColor = System.Drawing.Color.Transparent
        Me.ViewToolStripMenuItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ViewToolStripMenuItem.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ViewToolStripMenuItem.Margin = New System.Windows.Forms.Padding(0)
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(60, 25)
        Me.ViewToolStripMenuItem.Text = "Ansicht"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.BackColor = System.Drawing.Color.Transparent
        Me.ToolsToolStripMenuItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolsToolStripMenuItem.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolsToolStripMenuItem.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(51, 25)
        Me.ToolsToolStripMenuItem.Text = "Extras"
        '
        'splitDocCmt
        '
        Me.splitDocCmt.BackColor = System.Drawing.Color.Gray
        Me.splitDocCmt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.splitDocCmt.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.splitDocCmt.Location = New System.Drawing.Point(0, 585)
        Me.splitDocCmt.Name = "splitDocCmt"
        Me.splitDocCmt.Size = New System.Drawing.Size(798, 5)
        Me.splitDocCmt.TabIndex = 26
        Me.splitDocCmt.TabStop = False
        Me.splitDocCmt.Visible = False
        '
        'CommentArea
        '
        Me.CommentArea.BackColor = System.Drawing.Color.Transparent
        Me.CommentArea.ColumnCount = 3
        Me.CommentArea.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 70.0!))
        Me.CommentArea.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.0!))
        Me.CommentArea.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.0!))
        Me.CommentArea.Controls.Add(Me.btnSaveAddFld, 1, 0)
        Me.CommentArea.Controls.Add(Me.btnCnclAddFld, 2, 0)
        Me.CommentArea.Controls.Add(Me.lblAddFldTab, 0, 0)
        Me.CommentArea.Controls.Add(Me.tabAddFld, 0, 1)
        Me.CommentArea.Controls.Add(Me.PanelEvaluation, 0, 2)
        Me.CommentArea.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CommentArea.Location = New System.Drawing.Point(0, 590)
        Me.CommentArea.Name = "CommentArea"
        Me.CommentArea.RowCount = 3
        Me.CommentArea.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.CommentArea.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.CommentArea.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.CommentArea.Size = New System.Drawing.Size(798, 150)
        Me.CommentArea.TabIndex = 27
        Me.CommentArea.Visible = False
        '
        'btnSaveAddFld
        '
        Me.btnSaveAddFld.AutoSize = True
        Me.btnSaveAddFld.BackColor = System.Drawing.Color.White
        Me.btnSaveAddFld.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSaveAddFld.Enabled = False
        Me.btnSaveAddFld.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnSaveAddFld.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveAddFld.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSaveAddFld.Location = New System.Drawing.Point(561, 3)
        Me.btnSaveAddFld.Name = "btnSaveAddFld"
        Me.btnSaveAddFld.ReadState = 0
        Me.btnSaveAddFld.Size = New System.Drawing.Size(113, 19)
        Me.btnSaveAddFld.TabIndex = 82
        Me.btnSaveAddFld.Text = "Save"
        Me.btnSaveAddFld.TooltipText = ""
        Me.btnSaveAddFld.UseVisualStyleBackColor = False
        '
        'btnCnclAddFld
        '
        Me.btnCnclAddFld.AutoSize = True
        Me.btnCnclAddFld.BackColor = System.Drawing.Color.White
        Me.btnCnclAddFld.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCnclAddFld.Enabled = False
        Me.btnCnclAddFld.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnCnclAddFld.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCnclAddFld.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCnclAddFld.Location = New System.Drawing.Point(680, 3)
        Me.btnCnclAddFld.Name = "btnCnclAddFld"
        Me.btnCnclAddFld.ReadState = 0
        Me.btnCnclAddFld.Size = New System.Drawing.Size(115, 19)
        Me.btnCnclAddFld.TabIndex = 83
        Me.btnCnclAddFld.Text = "Cancel"
        Me.btnCnclAddFld.TooltipText = ""
        Me.btnCnclAddFld.UseVisualStyleBackColor = False
        '
        'lblAddFldTab
        '
        Me.lblAddFldTab.AutoSize = True
        Me.lblAddFldTab.BackColor = System.Drawing.Color.Transparent
        Me.lblAddFldTab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblAddFldTab.Location = New System.Drawing.Point(0, 0)
        Me.lblAddFldTab.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.lblAddFldTab.Name = "lblAddFldTab"
        Me.lblAddFldTab.Size = New System.Drawing.Size(555, 31)
        Me.lblAddFldTab.TabIndex = 2
        Me.lblAddFldTab.Text = "Zusätzliche Felder"
        '
        'tabAddFld
        '
        Me.CommentArea.SetColumnSpan(Me.tabAddFld, 3)
        Me.tabAddFld.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabAddFld.Location = New System.Drawing.Point(3, 34)
        Me.tabAddFld.MakeHeaderFlat = False
        Me.tabAddFld.Name = "tabAddFld"
        Me.tabAddFld.Size = New System.Drawing.Size(792, 45)
        Me.tabAddFld.TabIndex = 28
        '
        'PanelEvaluation
        '
        Me.PanelEvaluation.BackColor = System.Drawing.Color.Transparent
        Me.PanelEvaluation.ColumnCount = 2
        Me.CommentArea.SetColumnSpan(Me.PanelEvaluation, 3)
        Me.PanelEvaluation.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.PanelEvaluation.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 75.0!))
        Me.PanelEvaluation.Controls.Add(Me.lblDocCmtStat, 0, 0)
        Me.PanelEvaluation.Controls.Add(Me.cboDocCmtStat, 0, 1)
        Me.PanelEvaluation.Controls.Add(Me.txtBoxComment, 1, 0)
        Me.PanelEvaluation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEvaluation.Location = New System.Drawing.Point(3, 85)
        Me.PanelEvaluation.Name = "PanelEvaluation"
        Me.PanelEvaluation.RowCount = 2
        Me.PanelEvaluation.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PanelEvaluation.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PanelEvaluation.Size = New System.Drawing.Size(792, 62)
        Me.PanelEvaluation.TabIndex = 30
        '
        'lblDocCmtStat
        '
        Me.lblDocCmtStat.AutoSize = True
        Me.lblDocCmtStat.BackColor = System.Drawing.Color.Transparent
        Me.lblDocCmtStat.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblDocCmtStat.Location = New System.Drawing.Point(0, 7)
        Me.lblDocCmtStat.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.lblDocCmtStat.Name = "lblDocCmtStat"
        Me.lblDocCmtStat.Size = New System.Drawing.Size(195, 13)
        Me.lblDocCmtStat.TabIndex = 31
        Me.lblDocCmtStat.Text = "Kommentar hinzufügen"
        '
        'cboDocCmtStat
        '
        Me.cboDocCmtStat.Dock = System.Windows.Forms.DockStyle.Top
        Me.cboDocCmtStat.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.cboDocCmtStat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDocCmtStat.FormattingEnabled = True
        Me.cboDocCmtStat.Location = New System.Drawing.Point(3, 23)
        Me.cboDocCmtStat.Name = "cboDocCmtStat"
        Me.cboDocCmtStat.SelectedKey = CType(-1, Long)
        Me.cboDocCmtStat.Size = New System.Drawing.Size(192, 22)
        Me.cboDocCmtStat.TabIndex = 31
        '
        'txtBoxComment
        '
        Me.txtBoxComment.AutomatikScrollManagment = True
        Me.txtBoxComment.AutoUpdateLinks = True
        Me.txtBoxComment.BackColor = System.Drawing.SystemColors.Window
        Me.txtBoxComment.BorderColor = System.Drawing.Color.Gray
        Me.txtBoxComment.DetectUrls = True
        Me.txtBoxComment.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtBoxComment.DrawBorder = True
        Me.txtBoxComment.GreyedText = ""
        Me.txtBoxComment.HideSelection = False
        Me.txtBoxComment.Location = New System.Drawing.Point(201, 3)
        Me.txtBoxComment.Multiline = True
        Me.txtBoxComment.Name = "txtBoxComment"
        Me.txtBoxComment.ReadOnly = False
        Me.PanelEvaluation.SetRowSpan(Me.txtBoxComment, 2)
        Me.txtBoxComment.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\nouicompat\deflang1031{\fonttbl{\f0\fnil\fcharset0 V" &
    "erdana;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "{\*\generator Riched20 10.0.19041}\viewkind4\uc1 " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\pard\f0\fs17\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.txtBoxComment.ScrollBars = Common.Controls.SipFlatTextBox.SipScrollBars.Both
        Me.txtBoxComment.ScrollEnabled = True
        Me.txtBoxComment.ScrollPosition = 0
        Me.txtBoxComment.SelectedRtf = ""
        Me.txtBoxComment.SelectedText = ""
        Me.txtBoxComment.SelectionBackColor = System.Drawing.Color.White
        Me.txtBoxComment.SelectionColor = System.Drawing.Color.Black
        Me.txtBoxComment.SelectionFont = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBoxComment.SelectionLength = 0
        Me.txtBoxComment.SelectionStart = 0
        Me.txtBoxComment.SimpleSearchEnabled = False
        Me.txtBoxComment.Size = New System.Drawing.Size(588, 56)
        Me.txtBoxComment.TabIndex = 30
        Me.txtBoxComment.TextBoxWhiteBorder = 3
        Me.txtBoxComment.TextChangeEventActive = True
        Me.txtBoxComment.ZoomFactor = 1.0!
        '
        'mnuLine
        '
        Me.mnuLine.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.mnuLine.Dock = System.Windows.Forms.DockStyle.Top
        Me.mnuLine.Location = New System.Drawing.Point(0, 0)
        Me.mnuLine.Name = "mnuLine"
        Me.mnuLine.Size = New System.Drawing.Size(798, 1)
        Me.mnuLine.TabIndex = 21
        '
        'pnlTopRight
        '
        Me.pnlTopRight.BackColor = System.Drawing.Color.White
        Me.pnlTopRight.Controls.Add(Me.splitRight)
        Me.pnlTopRight.Controls.Add(Me.Panel3)
        Me.pnlTopRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTopRight.Location = New System.Drawing.Point(0, 0)
        Me.pnlTopRight.Name = "pnlTopRight"
        Me.pnlTopRight.Size = New System.Drawing.Size(312, 740)
        Me.pnlTopRight.TabIndex = 1
        '
        'splitRight
        '
        Me.splitRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitRight.Location = New System.Drawing.Point(0, 1)
        Me.splitRight.Name = "splitRight"
        Me.splitRight.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitRight.Panel1
        '
        Me.splitRight.Panel1.Controls.Add(Me.picImage)
        Me.splitRight.Panel1.Controls.Add(Me.prgImg)
        '
        'splitRight.Panel2
        '
        Me.splitRight.Panel2.Controls.Add(Me.picMosaic)
        Me.splitRight.Size = New System.Drawing.Size(312, 739)
        Me.splitRight.SplitterDistance = 440
        Me.splitRight.TabIndex = 3
        '
        'picImage
        '
        Me.picImage.ActImagePosition = -1
        Me.picImage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picImage.Location = New System.Drawing.Point(0, 0)
        Me.picImage.Margin = New System.Windows.Forms.Padding(6)
        Me.picImage.Name = "picImage"
        Me.picImage.Size = New System.Drawing.Size(312, 420)
        Me.picImage.TabIndex = 5
        Me.picImage.TotalImageCount = 0
        '
        'prgImg
        '
        Me.prgImg.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.prgImg.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.prgImg.GrayPercent = 0
        Me.prgImg.GreenPercent = 0
        Me.prgImg.Location = New System.Drawing.Point(0, 420)
        Me.prgImg.Name = "prgImg"
        Me.prgImg.OneStepTimeMS = 0
        Me.prgImg.RedPercent = 0
        Me.prgImg.Size = New System.Drawing.Size(312, 20)
        Me.prgImg.TabIndex = 4
        '
        'picMosaic
        '
        Me.picMosaic.BackColor = System.Drawing.Color.White
        Me.picMosaic.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picMosaic.Location = New System.Drawing.Point(0, 0)
        Me.picMosaic.Margin = New System.Windows.Forms.Padding(6)
        Me.picMosaic.Name = "picMosaic"
        Me.picMosaic.Size = New System.Drawing.Size(312, 295)
        Me.picMosaic.TabIndex = 0
        '
        'Panel3
        '
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(312, 1)
        Me.Panel3.TabIndex = 0
        '
        'pnlTaskItemCtrls
        '
        Me.pnlTaskItemCtrls.AutoSize = True
        Me.pnlTaskItemCtrls.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlTaskItemCtrls.Location = New System.Drawing.Point(1120, 0)
        Me.pnlTaskItemCtrls.Name = "pnlTaskItemCtrls"
        Me.pnlTaskItemCtrls.Padding = New System.Windows.Forms.Padding(3, 5, 2, 2)
        Me.pnlTaskItemCtrls.Size = New System.Drawing.Size(5, 30)
        Me.pnlTaskItemCtrls.TabIndex = 83
        '
        'btnReadNotRel
        '
        Me.btnReadNotRel.AllowDrag = False
        Me.btnReadNotRel.BackColor = System.Drawing.Color.Transparent
        Me.btnReadNotRel.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnReadNotRel.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnReadNotRel.Image = My.Resources.Resources.Unread_13
        Me.btnReadNotRel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnReadNotRel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnReadNotRel.Name = "btnReadNotRel"
        Me.btnReadNotRel.ReadState = 0
        Me.btnReadNotRel.Size = New System.Drawing.Size(65, 22)
        Me.btnReadNotRel.Text = "Unread"
        '
        'ToolStrip2
        '
        Me.ToolStrip2.AutoSize = False
        Me.ToolStrip2.BackColor = System.Drawing.Color.Transparent
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStrip2.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnShowAddFld, Me.btnSep2, Me.btnSgtAssign, Me.btnSep3, Me.btnUp, Me.btnDown, Me.btnSep4, Me.btnReadNotRel, Me.btnSep5, Me.btnWorkFlowHistory})
        Me.ToolStrip2.Location = New System.Drawing.Point(0, 5)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Padding = New System.Windows.Forms.Padding(0)
        Me.ToolStrip2.Size = New System.Drawing.Size(1120, 25)
        Me.ToolStrip2.TabIndex = 1
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'btnShowAddFld
        '
        Me.btnShowAddFld.BackColor = System.Drawing.Color.Transparent
        Me.btnShowAddFld.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnShowAddFld.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnShowAddFld.Image = My.Resources.Resources.Comment
        Me.btnShowAddFld.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnShowAddFld.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnShowAddFld.Name = "btnShowAddFld"
        Me.btnShowAddFld.Size = New System.Drawing.Size(152, 22)
        Me.btnShowAddFld.Text = "Dokumentkommentar"
        '
        'btnSep2
        '
        Me.btnSep2.BackColor = System.Drawing.Color.Transparent
        Me.btnSep2.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSep2.Name = "btnSep2"
        Me.btnSep2.Size = New System.Drawing.Size(6, 25)
        '
        'btnSgtAssign
        '
        Me.btnSgtAssign.BackColor = System.Drawing.Color.Transparent
        Me.btnSgtAssign.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSgtAssign.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSgtAssign.Image = My.Resources.Resources.SimpleFolderAssign
        Me.btnSgtAssign.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSgtAssign.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnSgtAssign.Margin = New System.Windows.Forms.Padding(0)
        Me.btnSgtAssign.Name = "btnSgtAssign"
        Me.btnSgtAssign.Size = New System.Drawing.Size(108, 25)
        Me.btnSgtAssign.Text = "Assign patent"
        Me.btnSgtAssign.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnSep3
        '
        Me.btnSep3.BackColor = System.Drawing.Color.Transparent
        Me.btnSep3.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSep3.Name = "btnSep3"
        Me.btnSep3.Size = New System.Drawing.Size(6, 25)
        '
        'btnUp
        '
        Me.btnUp.BackColor = System.Drawing.Color.Transparent
        Me.btnUp.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnUp.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUp.Image = My.Resources.Resources.back
        Me.btnUp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnUp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(88, 22)
        Me.btnUp.Text = "Vorheriges"
        '
        'btnDown
        '
        Me.btnDown.BackColor = System.Drawing.Color.Transparent
        Me.btnDown.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnDown.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDown.Image = My.Resources.Resources.forward
        Me.btnDown.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDown.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(78, 22)
        Me.btnDown.Text = "Nächstes"
        Me.btnDown.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDown.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'btnSep4
        '
        Me.btnSep4.BackColor = System.Drawing.Color.Transparent
        Me.btnSep4.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSep4.Name = "btnSep4"
        Me.btnSep4.Size = New System.Drawing.Size(6, 25)
        '
        'btnSep5
        '
        Me.btnSep5.BackColor = System.Drawing.Color.Transparent
        Me.btnSep5.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSep5.Name = "btnSep5"
        Me.btnSep5.Size = New System.Drawing.Size(6, 25)
        '
        'btnWorkFlowHistory
        '
        Me.btnWorkFlowHistory.BackColor = System.Drawing.Color.Transparent
        Me.btnWorkFlowHistory.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnWorkFlowHistory.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnWorkFlowHistory.Image = My.Resources.Resources.clock
        Me.btnWorkFlowHistory.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnWorkFlowHistory.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnWorkFlowHistory.Name = "btnWorkFlowHistory"
        Me.btnWorkFlowHistory.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.btnWorkFlowHistory.Size = New System.Drawing.Size(126, 22)
        Me.btnWorkFlowHistory.Text = "Workflow Historie"
        Me.btnWorkFlowHistory.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnWorkFlowHistory.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnWorkFlowHistory.ToolTipText = "Workflow History"
        '
        'ToolStripLabelFiled
        '
        Me.ToolStripLabelFiled.Name = "ToolStripLabelFiled"
        Me.ToolStripLabelFiled.Size = New System.Drawing.Size(23, 23)
        '
        'ToolStripTextFiled
        '
        Me.ToolStripTextFiled.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ToolStripTextFiled.Name = "ToolStripTextFiled"
        Me.ToolStripTextFiled.Size = New System.Drawing.Size(100, 31)
        '
        'lblTranslateTo
        '
        Me.lblTranslateTo.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblTranslateTo.AutoSize = True
        Me.lblTranslateTo.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblTranslateTo.Location = New System.Drawing.Point(375, 5)
        Me.lblTranslateTo.Margin = New System.Windows.Forms.Padding(0)
        Me.lblTranslateTo.Name = "lblTranslateTo"
        Me.lblTranslateTo.Size = New System.Drawing.Size(88, 14)
        Me.lblTranslateTo.TabIndex = 46
        Me.lblTranslateTo.Text = "Translate to:"
        '
        'Panel13
        '
        Me.Panel13.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel13.Location = New System.Drawing.Point(428, 0)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(5, 22)
        Me.Panel13.TabIndex = 34
        '
        'pnlBottomBar
        '
        Me.pnlBottomBar.Controls.Add(Me.ToolStrip2)
        Me.pnlBottomBar.Controls.Add(Me.pnlTaskItemCtrls)
        Me.pnlBottomBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottomBar.Location = New System.Drawing.Point(0, 742)
        Me.pnlBottomBar.Name = "pnlBottomBar"
        Me.pnlBottomBar.Size = New System.Drawing.Size(1125, 30)
        Me.pnlBottomBar.TabIndex = 22
        '
        'pnlLeft
        '
        Me.pnlLeft.BackColor = System.Drawing.Color.White
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(6, 742)
        Me.pnlLeft.TabIndex = 23
        '
        'btnTaskCmtInfo
        '
        Me.btnTaskCmtInfo.BackColor = System.Drawing.Color.Transparent
        Me.btnTaskCmtInfo.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnTaskCmtInfo.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.btnTaskCmtInfo.Image = My.Resources.Resources.Info
        Me.btnTaskCmtInfo.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnTaskCmtInfo.Margin = New System.Windows.Forms.Padding(0)
        Me.btnTaskCmtInfo.Name = "btnTaskCmtInfo"
        Me.btnTaskCmtInfo.Size = New System.Drawing.Size(22, 20)
        '
        'btnTaskInfo
        '
        Me.btnTaskInfo.BackColor = System.Drawing.Color.Transparent
        Me.btnTaskInfo.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnTaskInfo.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.btnTaskInfo.Image = My.Resources.Resources.Question
        Me.btnTaskInfo.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnTaskInfo.Margin = New System.Windows.Forms.Padding(0)
        Me.btnTaskInfo.Name = "btnTaskInfo"
        Me.btnTaskInfo.Size = New System.Drawing.Size(22, 20)
        '
        'txtDocCmt
        '
        Me.txtDocCmt.AutomatikScrollManagment = True
        Me.txtDocCmt.AutoUpdateLinks = True
        Me.txtDocCmt.BackColor = System.Drawing.SystemColors.Window
        Me.txtDocCmt.BorderColor = System.Drawing.Color.Gray
        Me.txtDocCmt.DetectUrls = True
        Me.txtDocCmt.Dock = System.Windows.Forms.DockStyle.Right
        Me.txtDocCmt.DrawBorder = True
        Me.txtDocCmt.GreyedText = ""
        Me.txtDocCmt.HideSelection = False
        Me.txtDocCmt.Location = New System.Drawing.Point(0, 0)
        Me.txtDocCmt.Multiline = True
        Me.txtDocCmt.Name = "txtDocCmt"
        Me.txtDocCmt.ReadOnly = False
        Me.txtDocCmt.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\nouicompat\deflang1031{\fonttbl{\f0\fnil\fcharset0 M" &
    "icrosoft Sans Serif;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "{\*\generator Riched20 10.0.19041}\viewkind4\uc1 " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\pard\f0\fs17\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.txtDocCmt.ScrollBars = Common.Controls.SipFlatTextBox.SipScrollBars.Both
        Me.txtDocCmt.ScrollEnabled = True
        Me.txtDocCmt.ScrollPosition = 0
        Me.txtDocCmt.SelectedRtf = ""
        Me.txtDocCmt.SelectedText = ""
        Me.txtDocCmt.SelectionBackColor = System.Drawing.Color.White
        Me.txtDocCmt.SelectionColor = System.Drawing.Color.Black
        Me.txtDocCmt.SelectionFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDocCmt.SelectionLength = 0
        Me.txtDocCmt.SelectionStart = 0
        Me.txtDocCmt.SimpleSearchEnabled = False
        Me.txtDocCmt.Size = New System.Drawing.Size(200, 100)
        Me.txtDocCmt.TabIndex = 0
        Me.txtDocCmt.TextBoxWhiteBorder = 3
        Me.txtDocCmt.TextChangeEventActive = True
        Me.txtDocCmt.ZoomFactor = 1.0!
        '
        'FormPatentView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1125, 772)
        Me.Controls.Add(Me.splitMain)
        Me.Controls.Add(Me.pnlLeft)
        Me.Controls.Add(Me.pnlBottomBar)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimumSize = New System.Drawing.Size(347, 300)
        Me.Name = "FormPatentView"
        Me.Text = "FormPatentView"
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel1.PerformLayout()
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.tableLayoutFiledPub.ResumeLayout(False)
        Me.tableLayoutFiledPub.PerformLayout()
        Me.pnlDocNo.ResumeLayout(False)
        CType(Me.picDocNoIco, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlIcons.ResumeLayout(False)
        CType(Me.picDocLink, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picDownloadPdf, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLegStat, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTranslation.ResumeLayout(False)
        Me.pnlToolButtons.ResumeLayout(False)
        Me.pnlToolButtons.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.CommentArea.ResumeLayout(False)
        Me.CommentArea.PerformLayout()
        Me.PanelEvaluation.ResumeLayout(False)
        Me.PanelEvaluation.PerformLayout()
        CType(Me.txtBoxComment, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTopRight.ResumeLayout(False)
        Me.splitRight.Panel1.ResumeLayout(False)
        Me.splitRight.Panel2.ResumeLayout(False)
        CType(Me.splitRight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitRight.ResumeLayout(False)
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.pnlBottomBar.ResumeLayout(False)
        Me.pnlBottomBar.PerformLayout()
        CType(Me.txtDocCmt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
