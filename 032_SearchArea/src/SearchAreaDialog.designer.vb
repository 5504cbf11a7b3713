Partial Class SearchAreaDialog
    Inherits Common.Forms.SipSimpleForm

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SearchAreaDialog))
        Me.btnSearchTree = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.btnResultSetList = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.btnSearchWord = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.tabCtrlSearch = New System.Windows.Forms.TabControl()
        Me.tabAdvSearch = New LngSelect.LocalisedControls.TabPage()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.pnlMainSearchContainer = New SearchArea.MainSearchContainer()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.pnlLeftBarWithSpace = New System.Windows.Forms.Panel()
        Me.pnlLeftBar = New System.Windows.Forms.Panel()
        Me.btnAddFldPub = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.btnDocCmt = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.btnFamCmt = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.pnlPublicSegment = New System.Windows.Forms.Panel()
        Me.btnPubSgtSrch = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.btnPublicSegment = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.btnResultSet = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.btnNewCont = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.lblAppend = New LngSelect.LocalisedControls.Label()
        Me.btnShowResSetAppend = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.btnAppendResSet = New LngSelect.LocalisedControls.SipToolStripDropDownButtonControl()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.lblSave = New LngSelect.LocalisedControls.Label()
        Me.btnShowResSetSave = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.btnSaveResSet = New LngSelect.LocalisedControls.SipToolStripDropDownButtonControl()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.btnAddSavedSearch = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.btnPatentunit = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.btnLegStatEval = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.btnIPC = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.btnLegStat = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.btnKindOfDoc = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.btnCountry = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.btnInventor = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.btnApplicant = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.btnPeriod = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.btnPhrase = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pnlLeftBorderSpace2 = New System.Windows.Forms.Panel()
        Me.pnlLeftBorderSpace = New System.Windows.Forms.Panel()
        Me.tabSimpleSearch = New LngSelect.LocalisedControls.TabPage()
        Me.pnlMainSearchContainerSimpleSearch = New SearchArea.MainSearchContainer()
        Me.tabPatNoSearch = New LngSelect.LocalisedControls.TabPage()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New LngSelect.LocalisedControls.TabPage()
        Me.txtPatNo = New SearchArea.CleanRichTextBox()
        Me.SipSimpleButton1 = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.TabPage2 = New LngSelect.LocalisedControls.TabPage()
        Me.cBxAppNo = New LngSelect.LocalisedControls.CheckBox()
        Me.cBxPatNo = New LngSelect.LocalisedControls.CheckBox()
        Me.lblSearchOptions = New LngSelect.LocalisedControls.Label()
        Me.txtDocNo = New System.Windows.Forms.TextBox()
        Me.txtCC = New System.Windows.Forms.TextBox()
        Me.lblDoc = New LngSelect.LocalisedControls.Label()
        Me.lblCC = New LngSelect.LocalisedControls.Label()
        Me.btnSearchHistory = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.btnSrchReport = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.btnExit = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.btnFindInResult = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.btnStartSearch = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.btnClear = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.btnSaveAs = New LngSelect.LocalisedControls.SipToolStripDropDownButtonControl()
        Me.btnTools = New LngSelect.LocalisedControls.SipToolStripDropDownButtonControl()
        Me.btnSave = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.btnOpenSearch = New LngSelect.LocalisedControls.SipToolStripDropDownButtonControl()
        Me.pnlHead = New System.Windows.Forms.Panel()
        Me.btnSpace2 = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.btnChkStd = New LngSelect.LocalisedControls.SipToolStripButtonControl()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.btnSimple2Adv = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.pnlLeft = New System.Windows.Forms.Panel()
        Me.pnlRight = New System.Windows.Forms.Panel()
        Me.pnlMiddle = New System.Windows.Forms.Panel()
        Me.pnlHeaderBorder = New System.Windows.Forms.Panel()
        Me.tabCtrlSearch.SuspendLayout()
        Me.tabAdvSearch.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlLeftBarWithSpace.SuspendLayout()
        Me.pnlLeftBar.SuspendLayout()
        CType(Me.btnAddFldPub, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnDocCmt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnFamCmt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPublicSegment.SuspendLayout()
        CType(Me.btnPubSgtSrch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnPublicSegment, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnResultSet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel7.SuspendLayout()
        CType(Me.btnNewCont, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel10.SuspendLayout()
        CType(Me.btnShowResSetAppend, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnAppendResSet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel9.SuspendLayout()
        CType(Me.btnShowResSetSave, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnSaveResSet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnAddSavedSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnPatentunit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnLegStatEval, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnIPC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnLegStat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnKindOfDoc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnCountry, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnInventor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnApplicant, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnPeriod, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnPhrase, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabSimpleSearch.SuspendLayout()
        Me.tabPatNoSearch.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.txtPatNo.SuspendLayout()
        CType(Me.SipSimpleButton1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.btnExit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnFindInResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnStartSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnClear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnSaveAs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnTools, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnSave, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnOpenSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHead.SuspendLayout()
        CType(Me.btnSpace2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnChkStd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBottom.SuspendLayout()
        CType(Me.btnSimple2Adv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMiddle.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSearchTree
        '
        Me.btnSearchTree.BackColor = System.Drawing.Color.White
        Me.btnSearchTree.LngId = CType(0, Long)
        Me.btnSearchTree.Name = "btnSearchTree"
        Me.btnSearchTree.Size = New System.Drawing.Size(125, 22)
        Me.btnSearchTree.Text = "Search Tree"
        '
        'btnResultSetList
        '
        Me.btnResultSetList.BackColor = System.Drawing.Color.White
        Me.btnResultSetList.LngId = CType(1774, Long)
        Me.btnResultSetList.Name = "btnResultSetList"
        Me.btnResultSetList.Size = New System.Drawing.Size(125, 22)
        Me.btnResultSetList.Text = "Result Set"
        '
        'btnSearchWord
        '
        Me.btnSearchWord.BackColor = System.Drawing.Color.White
        Me.btnSearchWord.LngId = CType(2292, Long)
        Me.btnSearchWord.Name = "btnSearchWord"
        Me.btnSearchWord.Size = New System.Drawing.Size(125, 22)
        Me.btnSearchWord.Text = "Word Index"
        '
        'tabCtrlSearch
        '
        Me.tabCtrlSearch.Controls.Add(Me.tabAdvSearch)
        Me.tabCtrlSearch.Controls.Add(Me.tabSimpleSearch)
        Me.tabCtrlSearch.Controls.Add(Me.tabPatNoSearch)
        Me.tabCtrlSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabCtrlSearch.Location = New System.Drawing.Point(0, 5)
        Me.tabCtrlSearch.Name = "tabCtrlSearch"
        Me.tabCtrlSearch.SelectedIndex = 0
        Me.tabCtrlSearch.Size = New System.Drawing.Size(764, 708)
        Me.tabCtrlSearch.TabIndex = 0
        '
        'tabAdvSearch
        '
        Me.tabAdvSearch.BackColor = System.Drawing.SystemColors.Control
        Me.tabAdvSearch.Controls.Add(Me.Panel2)
        Me.tabAdvSearch.Controls.Add(Me.pnlLeftBarWithSpace)
        Me.tabAdvSearch.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.tabAdvSearch.LngId = CType(2695, Long)
        Me.tabAdvSearch.Location = New System.Drawing.Point(4, 22)
        Me.tabAdvSearch.Name = "tabAdvSearch"
        Me.tabAdvSearch.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAdvSearch.Size = New System.Drawing.Size(756, 682)
        Me.tabAdvSearch.TabIndex = 0
        Me.tabAdvSearch.Text = "Advanced search"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.Controls.Add(Me.pnlMainSearchContainer)
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(160, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(593, 676)
        Me.Panel2.TabIndex = 17
        '
        'pnlMainSearchContainer
        '
        Me.pnlMainSearchContainer.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(138, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.pnlMainSearchContainer.AllowDrop = True
        Me.pnlMainSearchContainer.AutoScroll = True
        Me.pnlMainSearchContainer.AutoSize = True
        Me.pnlMainSearchContainer.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.pnlMainSearchContainer.ChildMargin = New System.Windows.Forms.Padding(30, 0, 0, 4)
        Me.pnlMainSearchContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMainSearchContainer.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.pnlMainSearchContainer.IncludeWholeFam = False
        Me.pnlMainSearchContainer.IsActive = False
        Me.pnlMainSearchContainer.Location = New System.Drawing.Point(0, 20)
        Me.pnlMainSearchContainer.MayBeActive = True
        Me.pnlMainSearchContainer.Name = "pnlMainSearchContainer"
        Me.pnlMainSearchContainer.Size = New System.Drawing.Size(593, 656)
        Me.pnlMainSearchContainer.StaticZIndex = 0
        Me.pnlMainSearchContainer.TabIndex = 12
        Me.pnlMainSearchContainer.Title = ""
        Me.pnlMainSearchContainer.WrapContents = False
        Me.pnlMainSearchContainer.ZIndex = 0
        '
        'Panel3
        '
        Me.Panel3.AllowDrop = True
        Me.Panel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(593, 20)
        Me.Panel3.TabIndex = 11
        '
        'pnlLeftBarWithSpace
        '
        Me.pnlLeftBarWithSpace.Controls.Add(Me.pnlLeftBar)
        Me.pnlLeftBarWithSpace.Controls.Add(Me.pnlLeftBorderSpace2)
        Me.pnlLeftBarWithSpace.Controls.Add(Me.pnlLeftBorderSpace)
        Me.pnlLeftBarWithSpace.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeftBarWithSpace.Location = New System.Drawing.Point(3, 3)
        Me.pnlLeftBarWithSpace.Name = "pnlLeftBarWithSpace"
        Me.pnlLeftBarWithSpace.Size = New System.Drawing.Size(157, 676)
        Me.pnlLeftBarWithSpace.TabIndex = 18
        '
        'pnlLeftBar
        '
        Me.pnlLeftBar.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlLeftBar.Controls.Add(Me.btnAddFldPub)
        Me.pnlLeftBar.Controls.Add(Me.btnDocCmt)
        Me.pnlLeftBar.Controls.Add(Me.btnFamCmt)
        Me.pnlLeftBar.Controls.Add(Me.Panel11)
        Me.pnlLeftBar.Controls.Add(Me.pnlPublicSegment)
        Me.pnlLeftBar.Controls.Add(Me.btnResultSet)
        Me.pnlLeftBar.Controls.Add(Me.Panel7)
        Me.pnlLeftBar.Controls.Add(Me.Panel10)
        Me.pnlLeftBar.Controls.Add(Me.btnAppendResSet)
        Me.pnlLeftBar.Controls.Add(Me.Panel9)
        Me.pnlLeftBar.Controls.Add(Me.btnSaveResSet)
        Me.pnlLeftBar.Controls.Add(Me.Panel4)
        Me.pnlLeftBar.Controls.Add(Me.btnAddSavedSearch)
        Me.pnlLeftBar.Controls.Add(Me.btnPatentunit)
        Me.pnlLeftBar.Controls.Add(Me.btnLegStatEval)
        Me.pnlLeftBar.Controls.Add(Me.btnIPC)
        Me.pnlLeftBar.Controls.Add(Me.btnLegStat)
        Me.pnlLeftBar.Controls.Add(Me.btnKindOfDoc)
        Me.pnlLeftBar.Controls.Add(Me.btnCountry)
        Me.pnlLeftBar.Controls.Add(Me.btnInventor)
        Me.pnlLeftBar.Controls.Add(Me.btnApplicant)
        Me.pnlLeftBar.Controls.Add(Me.btnPeriod)
        Me.pnlLeftBar.Controls.Add(Me.btnPhrase)
        Me.pnlLeftBar.Controls.Add(Me.Panel1)
        Me.pnlLeftBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLeftBar.Location = New System.Drawing.Point(5, 0)
        Me.pnlLeftBar.Name = "pnlLeftBar"
        Me.pnlLeftBar.Size = New System.Drawing.Size(147, 676)
        Me.pnlLeftBar.TabIndex = 7
        '
        'btnAddFldPub
        '
        Me.btnAddFldPub.AllowDrag = True
        Me.btnAddFldPub.BackColor = System.Drawing.Color.White
        Me.btnAddFldPub.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnAddFldPub.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnAddFldPub.ButtonText = "1582"
        Me.btnAddFldPub.Checked = False
        Me.btnAddFldPub.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnAddFldPub.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnAddFldPub.DrawEdge = True
        Me.btnAddFldPub.FixedBackColor = System.Drawing.Color.White
        Me.btnAddFldPub.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnAddFldPub.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddFldPub.GlowEnabled = False
        Me.btnAddFldPub.Image = My.Resources.Resources.sticky_note__plus
        Me.btnAddFldPub.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnAddFldPub.IsForToolStrip = True
        Me.btnAddFldPub.LngId = CType(1582, Long)
        Me.btnAddFldPub.Location = New System.Drawing.Point(0, 449)
        Me.btnAddFldPub.Margin = New System.Windows.Forms.Padding(0)
        Me.btnAddFldPub.Name = "btnAddFldPub"
        Me.btnAddFldPub.PaintBorder = True
        Me.btnAddFldPub.ShowFocus = True
        Me.btnAddFldPub.Size = New System.Drawing.Size(147, 23)
        Me.btnAddFldPub.TabIndex = 46
        Me.btnAddFldPub.Text = "Additional Fields"
        Me.btnAddFldPub.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.btnAddFldPub.ToolTip = ""
        Me.btnAddFldPub.UseFixedBackColor = False
        '
        'btnDocCmt
        '
        Me.btnDocCmt.AllowDrag = True
        Me.btnDocCmt.BackColor = System.Drawing.Color.White
        Me.btnDocCmt.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnDocCmt.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnDocCmt.ButtonText = "66"
        Me.btnDocCmt.Checked = False
        Me.btnDocCmt.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnDocCmt.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnDocCmt.DrawEdge = True
        Me.btnDocCmt.FixedBackColor = System.Drawing.Color.White
        Me.btnDocCmt.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnDocCmt.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDocCmt.GlowEnabled = False
        Me.btnDocCmt.Image = My.Resources.Resources.flag
        Me.btnDocCmt.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnDocCmt.IsForToolStrip = True
        Me.btnDocCmt.LngId = CType(66, Long)
        Me.btnDocCmt.Location = New System.Drawing.Point(0, 426)
        Me.btnDocCmt.Margin = New System.Windows.Forms.Padding(0)
        Me.btnDocCmt.Name = "btnDocCmt"
        Me.btnDocCmt.PaintBorder = True
        Me.btnDocCmt.ShowFocus = True
        Me.btnDocCmt.Size = New System.Drawing.Size(147, 23)
        Me.btnDocCmt.TabIndex = 45
        Me.btnDocCmt.Text = "Comment"
        Me.btnDocCmt.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.btnDocCmt.ToolTip = ""
        Me.btnDocCmt.UseFixedBackColor = False
        '
        'btnFamCmt
        '
        Me.btnFamCmt.AllowDrag = True
        Me.btnFamCmt.BackColor = System.Drawing.Color.White
        Me.btnFamCmt.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnFamCmt.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnFamCmt.ButtonText = "2429"
        Me.btnFamCmt.Checked = False
        Me.btnFamCmt.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnFamCmt.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnFamCmt.DrawEdge = True
        Me.btnFamCmt.FixedBackColor = System.Drawing.Color.White
        Me.btnFamCmt.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnFamCmt.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFamCmt.GlowEnabled = False
        Me.btnFamCmt.Image = My.Resources.Resources.Edit_16
        Me.btnFamCmt.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnFamCmt.IsForToolStrip = True
        Me.btnFamCmt.LngId = CType(2429, Long)
        Me.btnFamCmt.Location = New System.Drawing.Point(0, 403)
        Me.btnFamCmt.Margin = New System.Windows.Forms.Padding(0)
        Me.btnFamCmt.Name = "btnFamCmt"
        Me.btnFamCmt.PaintBorder = True
        Me.btnFamCmt.ShowFocus = True
        Me.btnFamCmt.Size = New System.Drawing.Size(147, 23)
        Me.btnFamCmt.TabIndex = 43
        Me.btnFamCmt.Text = "Corporate Abstract"
        Me.btnFamCmt.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.btnFamCmt.ToolTip = ""
        Me.btnFamCmt.UseFixedBackColor = False
        '
        'Panel11
        '
        Me.Panel11.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel11.Location = New System.Drawing.Point(0, 382)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(147, 21)
        Me.Panel11.TabIndex = 49
        '
        'pnlPublicSegment
        '
        Me.pnlPublicSegment.BackColor = System.Drawing.Color.White
        Me.pnlPublicSegment.Controls.Add(Me.btnPubSgtSrch)
        Me.pnlPublicSegment.Controls.Add(Me.btnPublicSegment)
        Me.pnlPublicSegment.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlPublicSegment.Location = New System.Drawing.Point(0, 359)
        Me.pnlPublicSegment.Name = "pnlPublicSegment"
        Me.pnlPublicSegment.Size = New System.Drawing.Size(147, 23)
        Me.pnlPublicSegment.TabIndex = 41
        '
        'btnPubSgtSrch
        '
        Me.btnPubSgtSrch.AllowDrag = True
        Me.btnPubSgtSrch.BackColor = System.Drawing.Color.White
        Me.btnPubSgtSrch.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnPubSgtSrch.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.check
        Me.btnPubSgtSrch.ButtonText = ""
        Me.btnPubSgtSrch.Checked = False
        Me.btnPubSgtSrch.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnPubSgtSrch.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnPubSgtSrch.DrawEdge = True
        Me.btnPubSgtSrch.FixedBackColor = System.Drawing.Color.White
        Me.btnPubSgtSrch.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnPubSgtSrch.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.btnPubSgtSrch.GlowEnabled = False
        Me.btnPubSgtSrch.Image = Nothing
        Me.btnPubSgtSrch.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnPubSgtSrch.IsForToolStrip = True
        Me.btnPubSgtSrch.LngId = CType(0, Long)
        Me.btnPubSgtSrch.Location = New System.Drawing.Point(123, 0)
        Me.btnPubSgtSrch.Margin = New System.Windows.Forms.Padding(0)
        Me.btnPubSgtSrch.Name = "btnPubSgtSrch"
        Me.btnPubSgtSrch.PaintBorder = True
        Me.btnPubSgtSrch.ShowFocus = True
        Me.btnPubSgtSrch.Size = New System.Drawing.Size(24, 23)
        Me.btnPubSgtSrch.TabIndex = 14
        Me.btnPubSgtSrch.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.btnPubSgtSrch.ToolTip = ""
        Me.btnPubSgtSrch.UseFixedBackColor = False
        '
        'btnPublicSegment
        '
        Me.btnPublicSegment.AllowDrag = True
        Me.btnPublicSegment.BackColor = System.Drawing.Color.White
        Me.btnPublicSegment.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnPublicSegment.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnPublicSegment.ButtonText = "849"
        Me.btnPublicSegment.Checked = False
        Me.btnPublicSegment.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnPublicSegment.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnPublicSegment.DrawEdge = True
        Me.btnPublicSegment.FixedBackColor = System.Drawing.Color.White
        Me.btnPublicSegment.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnPublicSegment.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPublicSegment.GlowEnabled = False
        Me.btnPublicSegment.Image = My.Resources.Resources.SimpleFolder
        Me.btnPublicSegment.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnPublicSegment.IsForToolStrip = True
        Me.btnPublicSegment.LngId = CType(2836, Long)
        Me.btnPublicSegment.Location = New System.Drawing.Point(0, 0)
        Me.btnPublicSegment.Margin = New System.Windows.Forms.Padding(0)
        Me.btnPublicSegment.Name = "btnPublicSegment"
        Me.btnPublicSegment.PaintBorder = True
        Me.btnPublicSegment.ShowFocus = True
        Me.btnPublicSegment.Size = New System.Drawing.Size(123, 23)
        Me.btnPublicSegment.TabIndex = 12
        Me.btnPublicSegment.Text = "Folder"
        Me.btnPublicSegment.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.btnPublicSegment.ToolTip = ""
        Me.btnPublicSegment.UseFixedBackColor = False
        '
        'btnResultSet
        '
        Me.btnResultSet.AllowDrag = True
        Me.btnResultSet.BackColor = System.Drawing.Color.White
        Me.btnResultSet.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnResultSet.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnResultSet.ButtonText = "1774"
        Me.btnResultSet.Checked = False
        Me.btnResultSet.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnResultSet.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnResultSet.DrawEdge = True
        Me.btnResultSet.FixedBackColor = System.Drawing.Color.White
        Me.btnResultSet.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnResultSet.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnResultSet.GlowEnabled = False
        Me.btnResultSet.Image = My.Resources.Resources.set_2
        Me.btnResultSet.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnResultSet.IsForToolStrip = True
        Me.btnResultSet.LngId = CType(1774, Long)
        Me.btnResultSet.Location = New System.Drawing.Point(0, 336)
        Me.btnResultSet.Margin = New System.Windows.Forms.Padding(0)
        Me.btnResultSet.Name = "btnResultSet"
        Me.btnResultSet.PaintBorder = True
        Me.btnResultSet.ShowFocus = True
        Me.btnResultSet.Size = New System.Drawing.Size(147, 23)
        Me.btnResultSet.TabIndex = 11
        Me.btnResultSet.Text = "Result Set"
        Me.btnResultSet.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.btnResultSet.ToolTip = ""
        Me.btnResultSet.UseFixedBackColor = False
        '
        'Panel7
        '
        Me.Panel7.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel7.Controls.Add(Me.btnNewCont)
        Me.Panel7.Controls.Add(Me.Panel12)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel7.Location = New System.Drawing.Point(0, 273)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(147, 63)
        Me.Panel7.TabIndex = 42
        '
        'btnNewCont
        '
        Me.btnNewCont.AllowDrag = True
        Me.btnNewCont.BackColor = System.Drawing.Color.White
        Me.btnNewCont.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnNewCont.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnNewCont.ButtonText = "2430"
        Me.btnNewCont.Checked = False
        Me.btnNewCont.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnNewCont.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnNewCont.DrawEdge = True
        Me.btnNewCont.FixedBackColor = System.Drawing.Color.White
        Me.btnNewCont.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnNewCont.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNewCont.GlowEnabled = False
        Me.btnNewCont.Image = CType(resources.GetObject("btnNewCont.Image"), System.Drawing.Image)
        Me.btnNewCont.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnNewCont.IsForToolStrip = True
        Me.btnNewCont.LngId = CType(2430, Long)
        Me.btnNewCont.Location = New System.Drawing.Point(0, 21)
        Me.btnNewCont.Margin = New System.Windows.Forms.Padding(0)
        Me.btnNewCont.Name = "btnNewCont"
        Me.btnNewCont.PaintBorder = True
        Me.btnNewCont.ShowFocus = True
        Me.btnNewCont.Size = New System.Drawing.Size(147, 23)
        Me.btnNewCont.TabIndex = 27
        Me.btnNewCont.Text = "Brackets"
        Me.btnNewCont.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.btnNewCont.ToolTip = ""
        Me.btnNewCont.UseFixedBackColor = False
        '
        'Panel12
        '
        Me.Panel12.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel12.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel12.Location = New System.Drawing.Point(0, 0)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(147, 21)
        Me.Panel12.TabIndex = 50
        '
        'Panel10
        '
        Me.Panel10.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel10.Controls.Add(Me.lblAppend)
        Me.Panel10.Controls.Add(Me.btnShowResSetAppend)
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel10.Location = New System.Drawing.Point(0, 561)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(147, 23)
        Me.Panel10.TabIndex = 48
        '
        'lblAppend
        '
        Me.lblAppend.AutoSize = True
        Me.lblAppend.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblAppend.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblAppend.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblAppend.LngId = CType(1809, Long)
        Me.lblAppend.Location = New System.Drawing.Point(0, 10)
        Me.lblAppend.Name = "lblAppend"
        Me.lblAppend.Size = New System.Drawing.Size(74, 13)
        Me.lblAppend.TabIndex = 43
        Me.lblAppend.Text = "Append to: "
        Me.lblAppend.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnShowResSetAppend
        '
        Me.btnShowResSetAppend.AllowDrag = False
        Me.btnShowResSetAppend.BackColor = System.Drawing.Color.White
        Me.btnShowResSetAppend.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnShowResSetAppend.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnShowResSetAppend.ButtonText = ". . ."
        Me.btnShowResSetAppend.Checked = False
        Me.btnShowResSetAppend.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnShowResSetAppend.DrawEdge = True
        Me.btnShowResSetAppend.FixedBackColor = System.Drawing.Color.White
        Me.btnShowResSetAppend.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnShowResSetAppend.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnShowResSetAppend.GlowEnabled = False
        Me.btnShowResSetAppend.Image = Nothing
        Me.btnShowResSetAppend.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnShowResSetAppend.LngId = CType(0, Long)
        Me.btnShowResSetAppend.Location = New System.Drawing.Point(116, 8)
        Me.btnShowResSetAppend.Name = "btnShowResSetAppend"
        Me.btnShowResSetAppend.PaintBorder = True
        Me.btnShowResSetAppend.ShowFocus = True
        Me.btnShowResSetAppend.Size = New System.Drawing.Size(26, 15)
        Me.btnShowResSetAppend.TabIndex = 42
        Me.btnShowResSetAppend.Text = ". . ."
        Me.btnShowResSetAppend.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.btnShowResSetAppend.ToolTip = ""
        Me.btnShowResSetAppend.UseFixedBackColor = False
        '
        'btnAppendResSet
        '
        Me.btnAppendResSet.AllowDrag = False
        Me.btnAppendResSet.BackColor = System.Drawing.Color.White
        Me.btnAppendResSet.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnAppendResSet.BackGroundStyle = Common.Controls.SipToolStripDropDownButtonControl.SipToolButtonBGStyle.flat
        Me.btnAppendResSet.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnAppendResSet.ButtonText = "<none>"
        Me.btnAppendResSet.Checked = False
        Me.btnAppendResSet.CheckStyle = Common.Controls.SipContextMenu.CheckType.Radio
        Me.btnAppendResSet.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnAppendResSet.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnAppendResSet.DrawEdge = True
        Me.btnAppendResSet.DropDownStyle = Common.Controls.SipDropDownButton.SipDropDownButtonStyle.DropDownButton
        Me.btnAppendResSet.FixedBackColor = System.Drawing.Color.White
        Me.btnAppendResSet.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnAppendResSet.FixedText = False
        Me.btnAppendResSet.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAppendResSet.GlowEnabled = False
        Me.btnAppendResSet.Image = Nothing
        Me.btnAppendResSet.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnAppendResSet.IsForToolStrip = True
        Me.btnAppendResSet.ItemHeight = 20
        Me.btnAppendResSet.LngId = CType(0, Long)
        Me.btnAppendResSet.Location = New System.Drawing.Point(0, 584)
        Me.btnAppendResSet.Margin = New System.Windows.Forms.Padding(0)
        Me.btnAppendResSet.MinimumSize = New System.Drawing.Size(23, 20)
        Me.btnAppendResSet.Name = "btnAppendResSet"
        Me.btnAppendResSet.PaintBorder = True
        Me.btnAppendResSet.SelectedItem = "<none>"
        Me.btnAppendResSet.SelectedKey = ""
        Me.btnAppendResSet.ShowArrow = True
        Me.btnAppendResSet.ShowCheck = False
        Me.btnAppendResSet.ShowFocus = True
        Me.btnAppendResSet.ShowImage = False
        Me.btnAppendResSet.Size = New System.Drawing.Size(147, 23)
        Me.btnAppendResSet.TabIndex = 39
        Me.btnAppendResSet.Text = "<none>"
        Me.btnAppendResSet.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.btnAppendResSet.ToolTip = ""
        Me.btnAppendResSet.UseFixedBackColor = False
        '
        'Panel9
        '
        Me.Panel9.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel9.Controls.Add(Me.lblSave)
        Me.Panel9.Controls.Add(Me.btnShowResSetSave)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel9.Location = New System.Drawing.Point(0, 607)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(147, 23)
        Me.Panel9.TabIndex = 47
        '
        'lblSave
        '
        Me.lblSave.AutoSize = True
        Me.lblSave.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblSave.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblSave.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblSave.LngId = CType(1810, Long)
        Me.lblSave.Location = New System.Drawing.Point(0, 10)
        Me.lblSave.Name = "lblSave"
        Me.lblSave.Size = New System.Drawing.Size(58, 13)
        Me.lblSave.TabIndex = 44
        Me.lblSave.Text = "Save as:"
        Me.lblSave.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnShowResSetSave
        '
        Me.btnShowResSetSave.AllowDrag = False
        Me.btnShowResSetSave.BackColor = System.Drawing.Color.White
        Me.btnShowResSetSave.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnShowResSetSave.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnShowResSetSave.ButtonText = ". . ."
        Me.btnShowResSetSave.Checked = False
        Me.btnShowResSetSave.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnShowResSetSave.DrawEdge = True
        Me.btnShowResSetSave.FixedBackColor = System.Drawing.Color.White
        Me.btnShowResSetSave.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnShowResSetSave.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnShowResSetSave.GlowEnabled = False
        Me.btnShowResSetSave.Image = Nothing
        Me.btnShowResSetSave.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnShowResSetSave.LngId = CType(0, Long)
        Me.btnShowResSetSave.Location = New System.Drawing.Point(116, 8)
        Me.btnShowResSetSave.Name = "btnShowResSetSave"
        Me.btnShowResSetSave.PaintBorder = True
        Me.btnShowResSetSave.ShowFocus = True
        Me.btnShowResSetSave.Size = New System.Drawing.Size(26, 15)
        Me.btnShowResSetSave.TabIndex = 42
        Me.btnShowResSetSave.Text = ". . ."
        Me.btnShowResSetSave.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.btnShowResSetSave.ToolTip = ""
        Me.btnShowResSetSave.UseFixedBackColor = False
        '
        'btnSaveResSet
        '
        Me.btnSaveResSet.AllowDrag = False
        Me.btnSaveResSet.BackColor = System.Drawing.Color.White
        Me.btnSaveResSet.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnSaveResSet.BackGroundStyle = Common.Controls.SipToolStripDropDownButtonControl.SipToolButtonBGStyle.flat
        Me.btnSaveResSet.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnSaveResSet.ButtonText = "<none>"
        Me.btnSaveResSet.Checked = False
        Me.btnSaveResSet.CheckStyle = Common.Controls.SipContextMenu.CheckType.Radio
        Me.btnSaveResSet.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnSaveResSet.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnSaveResSet.DrawEdge = True
        Me.btnSaveResSet.DropDownStyle = Common.Controls.SipDropDownButton.SipDropDownButtonStyle.DropDownButton
        Me.btnSaveResSet.FixedBackColor = System.Drawing.Color.White
        Me.btnSaveResSet.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnSaveResSet.FixedText = False
        Me.btnSaveResSet.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSaveResSet.GlowEnabled = False
        Me.btnSaveResSet.Image = Nothing
        Me.btnSaveResSet.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnSaveResSet.IsForToolStrip = True
        Me.btnSaveResSet.ItemHeight = 20
        Me.btnSaveResSet.LngId = CType(0, Long)
        Me.btnSaveResSet.Location = New System.Drawing.Point(0, 630)
        Me.btnSaveResSet.Margin = New System.Windows.Forms.Padding(0)
        Me.btnSaveResSet.MinimumSize = New System.Drawing.Size(23, 20)
        Me.btnSaveResSet.Name = "btnSaveResSet"
        Me.btnSaveResSet.PaintBorder = True
        Me.btnSaveResSet.SelectedItem = "<none>"
        Me.btnSaveResSet.SelectedKey = ""
        Me.btnSaveResSet.ShowArrow = True
        Me.btnSaveResSet.ShowCheck = False
        Me.btnSaveResSet.ShowFocus = True
        Me.btnSaveResSet.ShowImage = False
        Me.btnSaveResSet.Size = New System.Drawing.Size(147, 23)
        Me.btnSaveResSet.TabIndex = 37
        Me.btnSaveResSet.Text = "<none>"
        Me.btnSaveResSet.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.btnSaveResSet.ToolTip = ""
        Me.btnSaveResSet.UseFixedBackColor = False
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel4.Location = New System.Drawing.Point(0, 653)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(147, 23)
        Me.Panel4.TabIndex = 36
        '
        'btnAddSavedSearch
        '
        Me.btnAddSavedSearch.AllowDrag = True
        Me.btnAddSavedSearch.BackColor = System.Drawing.Color.White
        Me.btnAddSavedSearch.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnAddSavedSearch.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnAddSavedSearch.ButtonText = "2294"
        Me.btnAddSavedSearch.Checked = False
        Me.btnAddSavedSearch.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnAddSavedSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnAddSavedSearch.DrawEdge = True
        Me.btnAddSavedSearch.FixedBackColor = System.Drawing.Color.White
        Me.btnAddSavedSearch.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnAddSavedSearch.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddSavedSearch.GlowEnabled = False
        Me.btnAddSavedSearch.Image = Nothing
        Me.btnAddSavedSearch.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.right
        Me.btnAddSavedSearch.IsForToolStrip = True
        Me.btnAddSavedSearch.LngId = CType(2294, Long)
        Me.btnAddSavedSearch.Location = New System.Drawing.Point(0, 250)
        Me.btnAddSavedSearch.Margin = New System.Windows.Forms.Padding(0)
        Me.btnAddSavedSearch.Name = "btnAddSavedSearch"
        Me.btnAddSavedSearch.PaintBorder = True
        Me.btnAddSavedSearch.ShowFocus = True
        Me.btnAddSavedSearch.Size = New System.Drawing.Size(147, 23)
        Me.btnAddSavedSearch.TabIndex = 17
        Me.btnAddSavedSearch.Text = "Saved  search:"
        Me.btnAddSavedSearch.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.btnAddSavedSearch.ToolTip = ""
        Me.btnAddSavedSearch.UseFixedBackColor = False
        Me.btnAddSavedSearch.Visible = False
        '
        'btnPatentunit
        '
        Me.btnPatentunit.AllowDrag = True
        Me.btnPatentunit.BackColor = System.Drawing.Color.White
        Me.btnPatentunit.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnPatentunit.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnPatentunit.ButtonText = "Patentunit"
        Me.btnPatentunit.Checked = False
        Me.btnPatentunit.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnPatentunit.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnPatentunit.DrawEdge = True
        Me.btnPatentunit.FixedBackColor = System.Drawing.Color.White
        Me.btnPatentunit.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnPatentunit.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPatentunit.GlowEnabled = False
        Me.btnPatentunit.Image = My.Resources.Resources.patentunit
        Me.btnPatentunit.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnPatentunit.IsForToolStrip = True
        Me.btnPatentunit.LngId = CType(3002, Long)
        Me.btnPatentunit.Location = New System.Drawing.Point(0, 227)
        Me.btnPatentunit.Margin = New System.Windows.Forms.Padding(0)
        Me.btnPatentunit.Name = "btnPatentunit"
        Me.btnPatentunit.PaintBorder = True
        Me.btnPatentunit.ShowFocus = True
        Me.btnPatentunit.Size = New System.Drawing.Size(147, 23)
        Me.btnPatentunit.TabIndex = 3
        Me.btnPatentunit.Text = "number + unit"
        Me.btnPatentunit.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.btnPatentunit.ToolTip = ""
        Me.btnPatentunit.UseFixedBackColor = False
        '
        'btnLegStatEval
        '
        Me.btnLegStatEval.AllowDrag = True
        Me.btnLegStatEval.BackColor = System.Drawing.Color.White
        Me.btnLegStatEval.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnLegStatEval.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnLegStatEval.ButtonText = "1773"
        Me.btnLegStatEval.Checked = False
        Me.btnLegStatEval.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnLegStatEval.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnLegStatEval.DrawEdge = True
        Me.btnLegStatEval.FixedBackColor = System.Drawing.Color.White
        Me.btnLegStatEval.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnLegStatEval.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLegStatEval.GlowEnabled = False
        Me.btnLegStatEval.Image = Nothing
        Me.btnLegStatEval.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.right
        Me.btnLegStatEval.IsForToolStrip = True
        Me.btnLegStatEval.LngId = CType(1773, Long)
        Me.btnLegStatEval.Location = New System.Drawing.Point(0, 204)
        Me.btnLegStatEval.Margin = New System.Windows.Forms.Padding(0)
        Me.btnLegStatEval.Name = "btnLegStatEval"
        Me.btnLegStatEval.PaintBorder = True
        Me.btnLegStatEval.ShowFocus = True
        Me.btnLegStatEval.Size = New System.Drawing.Size(147, 23)
        Me.btnLegStatEval.TabIndex = 13
        Me.btnLegStatEval.Text = "Legal Status Eval."
        Me.btnLegStatEval.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.btnLegStatEval.ToolTip = ""
        Me.btnLegStatEval.UseFixedBackColor = False
        '
        'btnIPC
        '
        Me.btnIPC.AllowDrag = True
        Me.btnIPC.BackColor = System.Drawing.Color.White
        Me.btnIPC.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnIPC.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnIPC.ButtonText = "2392"
        Me.btnIPC.Checked = False
        Me.btnIPC.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnIPC.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnIPC.DrawEdge = True
        Me.btnIPC.FixedBackColor = System.Drawing.Color.White
        Me.btnIPC.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnIPC.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnIPC.GlowEnabled = False
        Me.btnIPC.Image = My.Resources.Resources.node_tree
        Me.btnIPC.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnIPC.IsForToolStrip = True
        Me.btnIPC.LngId = CType(2392, Long)
        Me.btnIPC.Location = New System.Drawing.Point(0, 181)
        Me.btnIPC.Margin = New System.Windows.Forms.Padding(0)
        Me.btnIPC.Name = "btnIPC"
        Me.btnIPC.PaintBorder = True
        Me.btnIPC.ShowFocus = True
        Me.btnIPC.Size = New System.Drawing.Size(147, 23)
        Me.btnIPC.TabIndex = 10
        Me.btnIPC.Text = "Classification"
        Me.btnIPC.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.btnIPC.ToolTip = ""
        Me.btnIPC.UseFixedBackColor = False
        '
        'btnLegStat
        '
        Me.btnLegStat.AllowDrag = True
        Me.btnLegStat.BackColor = System.Drawing.Color.White
        Me.btnLegStat.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnLegStat.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnLegStat.ButtonText = "72"
        Me.btnLegStat.Checked = False
        Me.btnLegStat.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnLegStat.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnLegStat.DrawEdge = True
        Me.btnLegStat.FixedBackColor = System.Drawing.Color.White
        Me.btnLegStat.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnLegStat.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLegStat.GlowEnabled = False
        Me.btnLegStat.Image = My.Resources.Resources.para
        Me.btnLegStat.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnLegStat.IsForToolStrip = True
        Me.btnLegStat.LngId = CType(72, Long)
        Me.btnLegStat.Location = New System.Drawing.Point(0, 158)
        Me.btnLegStat.Margin = New System.Windows.Forms.Padding(0)
        Me.btnLegStat.Name = "btnLegStat"
        Me.btnLegStat.PaintBorder = True
        Me.btnLegStat.ShowFocus = True
        Me.btnLegStat.Size = New System.Drawing.Size(147, 23)
        Me.btnLegStat.TabIndex = 9
        Me.btnLegStat.Text = "Legal Status"
        Me.btnLegStat.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.btnLegStat.ToolTip = ""
        Me.btnLegStat.UseFixedBackColor = False
        '
        'btnKindOfDoc
        '
        Me.btnKindOfDoc.AllowDrag = True
        Me.btnKindOfDoc.BackColor = System.Drawing.Color.White
        Me.btnKindOfDoc.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnKindOfDoc.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnKindOfDoc.ButtonText = "1770"
        Me.btnKindOfDoc.Checked = False
        Me.btnKindOfDoc.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnKindOfDoc.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnKindOfDoc.DrawEdge = True
        Me.btnKindOfDoc.FixedBackColor = System.Drawing.Color.White
        Me.btnKindOfDoc.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnKindOfDoc.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnKindOfDoc.GlowEnabled = False
        Me.btnKindOfDoc.Image = My.Resources.Resources.document_attribute
        Me.btnKindOfDoc.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnKindOfDoc.IsForToolStrip = True
        Me.btnKindOfDoc.LngId = CType(1770, Long)
        Me.btnKindOfDoc.Location = New System.Drawing.Point(0, 135)
        Me.btnKindOfDoc.Margin = New System.Windows.Forms.Padding(0)
        Me.btnKindOfDoc.Name = "btnKindOfDoc"
        Me.btnKindOfDoc.PaintBorder = True
        Me.btnKindOfDoc.ShowFocus = True
        Me.btnKindOfDoc.Size = New System.Drawing.Size(147, 23)
        Me.btnKindOfDoc.TabIndex = 8
        Me.btnKindOfDoc.Text = "Kind of Document"
        Me.btnKindOfDoc.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.btnKindOfDoc.ToolTip = ""
        Me.btnKindOfDoc.UseFixedBackColor = False
        '
        'btnCountry
        '
        Me.btnCountry.AllowDrag = True
        Me.btnCountry.BackColor = System.Drawing.Color.White
        Me.btnCountry.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnCountry.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnCountry.ButtonText = "1544"
        Me.btnCountry.Checked = False
        Me.btnCountry.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnCountry.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnCountry.DrawEdge = True
        Me.btnCountry.FixedBackColor = System.Drawing.Color.White
        Me.btnCountry.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnCountry.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCountry.GlowEnabled = False
        Me.btnCountry.Image = My.Resources.Resources.globe_green
        Me.btnCountry.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnCountry.IsForToolStrip = True
        Me.btnCountry.LngId = CType(1544, Long)
        Me.btnCountry.Location = New System.Drawing.Point(0, 112)
        Me.btnCountry.Margin = New System.Windows.Forms.Padding(0)
        Me.btnCountry.Name = "btnCountry"
        Me.btnCountry.PaintBorder = True
        Me.btnCountry.ShowFocus = True
        Me.btnCountry.Size = New System.Drawing.Size(147, 23)
        Me.btnCountry.TabIndex = 7
        Me.btnCountry.Text = "Country"
        Me.btnCountry.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.btnCountry.ToolTip = ""
        Me.btnCountry.UseFixedBackColor = False
        '
        'btnInventor
        '
        Me.btnInventor.AllowDrag = True
        Me.btnInventor.BackColor = System.Drawing.Color.White
        Me.btnInventor.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnInventor.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnInventor.ButtonText = "828"
        Me.btnInventor.Checked = False
        Me.btnInventor.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnInventor.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnInventor.DrawEdge = True
        Me.btnInventor.FixedBackColor = System.Drawing.Color.White
        Me.btnInventor.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnInventor.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnInventor.GlowEnabled = False
        Me.btnInventor.Image = My.Resources.Resources.inv
        Me.btnInventor.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnInventor.IsForToolStrip = True
        Me.btnInventor.LngId = CType(828, Long)
        Me.btnInventor.Location = New System.Drawing.Point(0, 89)
        Me.btnInventor.Margin = New System.Windows.Forms.Padding(0)
        Me.btnInventor.Name = "btnInventor"
        Me.btnInventor.PaintBorder = True
        Me.btnInventor.ShowFocus = True
        Me.btnInventor.Size = New System.Drawing.Size(147, 23)
        Me.btnInventor.TabIndex = 6
        Me.btnInventor.Text = "Inventor"
        Me.btnInventor.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.btnInventor.ToolTip = ""
        Me.btnInventor.UseFixedBackColor = False
        '
        'btnApplicant
        '
        Me.btnApplicant.AllowDrag = True
        Me.btnApplicant.BackColor = System.Drawing.Color.White
        Me.btnApplicant.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnApplicant.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnApplicant.ButtonText = "120"
        Me.btnApplicant.Checked = False
        Me.btnApplicant.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnApplicant.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnApplicant.DrawEdge = True
        Me.btnApplicant.FixedBackColor = System.Drawing.Color.White
        Me.btnApplicant.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnApplicant.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnApplicant.GlowEnabled = False
        Me.btnApplicant.Image = My.Resources.Resources.factory
        Me.btnApplicant.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnApplicant.IsForToolStrip = True
        Me.btnApplicant.LngId = CType(120, Long)
        Me.btnApplicant.Location = New System.Drawing.Point(0, 66)
        Me.btnApplicant.Margin = New System.Windows.Forms.Padding(0)
        Me.btnApplicant.Name = "btnApplicant"
        Me.btnApplicant.PaintBorder = True
        Me.btnApplicant.ShowFocus = True
        Me.btnApplicant.Size = New System.Drawing.Size(147, 23)
        Me.btnApplicant.TabIndex = 5
        Me.btnApplicant.Text = "Applicant"
        Me.btnApplicant.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.btnApplicant.ToolTip = ""
        Me.btnApplicant.UseFixedBackColor = False
        '
        'btnPeriod
        '
        Me.btnPeriod.AllowDrag = True
        Me.btnPeriod.BackColor = System.Drawing.Color.White
        Me.btnPeriod.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnPeriod.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnPeriod.ButtonText = "1769"
        Me.btnPeriod.Checked = False
        Me.btnPeriod.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnPeriod.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnPeriod.DrawEdge = True
        Me.btnPeriod.FixedBackColor = System.Drawing.Color.White
        Me.btnPeriod.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnPeriod.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPeriod.GlowEnabled = False
        Me.btnPeriod.Image = My.Resources.Resources.calendar_day
        Me.btnPeriod.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnPeriod.IsForToolStrip = True
        Me.btnPeriod.LngId = CType(1769, Long)
        Me.btnPeriod.Location = New System.Drawing.Point(0, 43)
        Me.btnPeriod.Margin = New System.Windows.Forms.Padding(0)
        Me.btnPeriod.Name = "btnPeriod"
        Me.btnPeriod.PaintBorder = True
        Me.btnPeriod.ShowFocus = True
        Me.btnPeriod.Size = New System.Drawing.Size(147, 23)
        Me.btnPeriod.TabIndex = 4
        Me.btnPeriod.Text = "Date"
        Me.btnPeriod.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.btnPeriod.ToolTip = ""
        Me.btnPeriod.UseFixedBackColor = False
        '
        'btnPhrase
        '
        Me.btnPhrase.AllowDrag = True
        Me.btnPhrase.BackColor = System.Drawing.Color.White
        Me.btnPhrase.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnPhrase.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnPhrase.ButtonText = "326"
        Me.btnPhrase.Checked = False
        Me.btnPhrase.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnPhrase.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnPhrase.DrawEdge = True
        Me.btnPhrase.FixedBackColor = System.Drawing.Color.White
        Me.btnPhrase.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnPhrase.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPhrase.GlowEnabled = False
        Me.btnPhrase.Image = My.Resources.Resources.ui_text_area
        Me.btnPhrase.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnPhrase.IsForToolStrip = True
        Me.btnPhrase.LngId = CType(326, Long)
        Me.btnPhrase.Location = New System.Drawing.Point(0, 20)
        Me.btnPhrase.Margin = New System.Windows.Forms.Padding(0)
        Me.btnPhrase.Name = "btnPhrase"
        Me.btnPhrase.PaintBorder = True
        Me.btnPhrase.ShowFocus = True
        Me.btnPhrase.Size = New System.Drawing.Size(147, 23)
        Me.btnPhrase.TabIndex = 3
        Me.btnPhrase.Text = "Text"
        Me.btnPhrase.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.btnPhrase.ToolTip = ""
        Me.btnPhrase.UseFixedBackColor = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(147, 20)
        Me.Panel1.TabIndex = 2
        '
        'pnlLeftBorderSpace2
        '
        Me.pnlLeftBorderSpace2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlLeftBorderSpace2.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlLeftBorderSpace2.Location = New System.Drawing.Point(152, 0)
        Me.pnlLeftBorderSpace2.Name = "pnlLeftBorderSpace2"
        Me.pnlLeftBorderSpace2.Size = New System.Drawing.Size(5, 676)
        Me.pnlLeftBorderSpace2.TabIndex = 13
        '
        'pnlLeftBorderSpace
        '
        Me.pnlLeftBorderSpace.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlLeftBorderSpace.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeftBorderSpace.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeftBorderSpace.Name = "pnlLeftBorderSpace"
        Me.pnlLeftBorderSpace.Size = New System.Drawing.Size(5, 676)
        Me.pnlLeftBorderSpace.TabIndex = 12
        '
        'tabSimpleSearch
        '
        Me.tabSimpleSearch.BackColor = System.Drawing.SystemColors.Control
        Me.tabSimpleSearch.Controls.Add(Me.pnlMainSearchContainerSimpleSearch)
        Me.tabSimpleSearch.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.tabSimpleSearch.LngId = CType(2696, Long)
        Me.tabSimpleSearch.Location = New System.Drawing.Point(4, 22)
        Me.tabSimpleSearch.Name = "tabSimpleSearch"
        Me.tabSimpleSearch.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSimpleSearch.Size = New System.Drawing.Size(756, 682)
        Me.tabSimpleSearch.TabIndex = 1
        Me.tabSimpleSearch.Text = "Simple search"
        '
        'pnlMainSearchContainerSimpleSearch
        '
        Me.pnlMainSearchContainerSimpleSearch.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(138, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.pnlMainSearchContainerSimpleSearch.AllowDrop = True
        Me.pnlMainSearchContainerSimpleSearch.AutoScroll = True
        Me.pnlMainSearchContainerSimpleSearch.AutoSize = True
        Me.pnlMainSearchContainerSimpleSearch.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.pnlMainSearchContainerSimpleSearch.ChildMargin = New System.Windows.Forms.Padding(30, 0, 0, 4)
        Me.pnlMainSearchContainerSimpleSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMainSearchContainerSimpleSearch.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.pnlMainSearchContainerSimpleSearch.IncludeWholeFam = False
        Me.pnlMainSearchContainerSimpleSearch.IsActive = False
        Me.pnlMainSearchContainerSimpleSearch.Location = New System.Drawing.Point(3, 3)
        Me.pnlMainSearchContainerSimpleSearch.MayBeActive = True
        Me.pnlMainSearchContainerSimpleSearch.Name = "pnlMainSearchContainerSimpleSearch"
        Me.pnlMainSearchContainerSimpleSearch.Size = New System.Drawing.Size(750, 676)
        Me.pnlMainSearchContainerSimpleSearch.StaticZIndex = 0
        Me.pnlMainSearchContainerSimpleSearch.TabIndex = 13
        Me.pnlMainSearchContainerSimpleSearch.Title = ""
        Me.pnlMainSearchContainerSimpleSearch.WrapContents = False
        Me.pnlMainSearchContainerSimpleSearch.ZIndex = 0
        '
        'tabPatNoSearch
        '
        Me.tabPatNoSearch.Controls.Add(Me.TabControl1)
        Me.tabPatNoSearch.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.tabPatNoSearch.LngId = CType(2404, Long)
        Me.tabPatNoSearch.Location = New System.Drawing.Point(4, 22)
        Me.tabPatNoSearch.Name = "tabPatNoSearch"
        Me.tabPatNoSearch.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPatNoSearch.Size = New System.Drawing.Size(756, 682)
        Me.tabPatNoSearch.TabIndex = 2
        Me.tabPatNoSearch.Text = "Number search"
        Me.tabPatNoSearch.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(3, 3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(750, 676)
        Me.TabControl1.TabIndex = 13
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.txtPatNo)
        Me.TabPage1.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.TabPage1.LngId = CType(1942, Long)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(742, 650)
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
        Me.txtPatNo.Controls.Add(Me.SipSimpleButton1)
        Me.txtPatNo.DetectUrls = True
        Me.txtPatNo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPatNo.DrawBorder = True
        Me.txtPatNo.HideSelection = False
        Me.txtPatNo.Location = New System.Drawing.Point(3, 3)
        Me.txtPatNo.Multiline = True
        Me.txtPatNo.Name = "txtPatNo"
        Me.txtPatNo.ReadOnly = False
        Me.txtPatNo.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fnil\fcharset0 Verdana;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\viewkind4\uc1\pard\f0\fs17\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.txtPatNo.ScrollBars = Common.Controls.SipFlatTextBox.SipScrollBars.Both
        Me.txtPatNo.ScrollPosition = 0
        Me.txtPatNo.SelectedRtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031\uc1 }" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.txtPatNo.SelectedText = ""
        Me.txtPatNo.SelectionBackColor = System.Drawing.Color.White
        Me.txtPatNo.SelectionColor = System.Drawing.Color.Black
        Me.txtPatNo.SelectionFont = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPatNo.SelectionLength = 0
        Me.txtPatNo.SelectionStart = 0
        Me.txtPatNo.SimpleSearchEnabled = False
        Me.txtPatNo.Size = New System.Drawing.Size(736, 644)
        Me.txtPatNo.TabIndex = 9
        Me.txtPatNo.TextBoxWhiteBorder = CType(3, Long)
        Me.txtPatNo.TextChangeEventActive = True
        Me.txtPatNo.ZoomFactor = 1.0!
        '
        'SipSimpleButton1
        '
        Me.SipSimpleButton1.AllowDrag = False
        Me.SipSimpleButton1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SipSimpleButton1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.SipSimpleButton1.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.SipSimpleButton1.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.SipSimpleButton1.ButtonText = "Clear"
        Me.SipSimpleButton1.Checked = False
        Me.SipSimpleButton1.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.SipSimpleButton1.DrawEdge = True
        Me.SipSimpleButton1.FixedBackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.SipSimpleButton1.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.SipSimpleButton1.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SipSimpleButton1.GlowEnabled = False
        Me.SipSimpleButton1.Image = Nothing
        Me.SipSimpleButton1.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.SipSimpleButton1.LngId = CType(270, Long)
        Me.SipSimpleButton1.Location = New System.Drawing.Point(544, 40)
        Me.SipSimpleButton1.Name = "SipSimpleButton1"
        Me.SipSimpleButton1.PaintBorder = True
        Me.SipSimpleButton1.ShowFocus = True
        Me.SipSimpleButton1.Size = New System.Drawing.Size(58, 20)
        Me.SipSimpleButton1.TabIndex = 14
        Me.SipSimpleButton1.Text = "Clear"
        Me.SipSimpleButton1.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.SipSimpleButton1.ToolTip = ""
        Me.SipSimpleButton1.UseFixedBackColor = False
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.cBxAppNo)
        Me.TabPage2.Controls.Add(Me.cBxPatNo)
        Me.TabPage2.Controls.Add(Me.lblSearchOptions)
        Me.TabPage2.Controls.Add(Me.txtDocNo)
        Me.TabPage2.Controls.Add(Me.txtCC)
        Me.TabPage2.Controls.Add(Me.lblDoc)
        Me.TabPage2.Controls.Add(Me.lblCC)
        Me.TabPage2.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.TabPage2.LngId = CType(63, Long)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(742, 650)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Advanced"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'cBxAppNo
        '
        Me.cBxAppNo.AutoSize = True
        Me.cBxAppNo.BackColor = System.Drawing.Color.Transparent
        Me.cBxAppNo.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cBxAppNo.LngId = CType(2397, Long)
        Me.cBxAppNo.Location = New System.Drawing.Point(20, 128)
        Me.cBxAppNo.Name = "cBxAppNo"
        Me.cBxAppNo.Size = New System.Drawing.Size(137, 17)
        Me.cBxAppNo.TabIndex = 47
        Me.cBxAppNo.Text = "Application Number"
        Me.cBxAppNo.UseVisualStyleBackColor = False
        '
        'cBxPatNo
        '
        Me.cBxPatNo.AutoSize = True
        Me.cBxPatNo.BackColor = System.Drawing.Color.Transparent
        Me.cBxPatNo.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cBxPatNo.LngId = CType(2424, Long)
        Me.cBxPatNo.Location = New System.Drawing.Point(21, 105)
        Me.cBxPatNo.Name = "cBxPatNo"
        Me.cBxPatNo.Size = New System.Drawing.Size(110, 17)
        Me.cBxPatNo.TabIndex = 46
        Me.cBxPatNo.Text = "Patent number"
        Me.cBxPatNo.UseVisualStyleBackColor = False
        '
        'lblSearchOptions
        '
        Me.lblSearchOptions.AutoSize = True
        Me.lblSearchOptions.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblSearchOptions.LngId = CType(8, Long)
        Me.lblSearchOptions.Location = New System.Drawing.Point(19, 80)
        Me.lblSearchOptions.Name = "lblSearchOptions"
        Me.lblSearchOptions.Size = New System.Drawing.Size(50, 13)
        Me.lblSearchOptions.TabIndex = 5
        Me.lblSearchOptions.Text = "Options"
        '
        'txtDocNo
        '
        Me.txtDocNo.Location = New System.Drawing.Point(62, 37)
        Me.txtDocNo.Name = "txtDocNo"
        Me.txtDocNo.Size = New System.Drawing.Size(231, 21)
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
        Me.lblDoc.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblDoc.LngId = CType(0, Long)
        Me.lblDoc.Location = New System.Drawing.Point(62, 21)
        Me.lblDoc.Name = "lblDoc"
        Me.lblDoc.Size = New System.Drawing.Size(114, 13)
        Me.lblDoc.TabIndex = 1
        Me.lblDoc.Text = "Document Number"
        '
        'lblCC
        '
        Me.lblCC.AutoSize = True
        Me.lblCC.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblCC.LngId = CType(97, Long)
        Me.lblCC.Location = New System.Drawing.Point(19, 21)
        Me.lblCC.Name = "lblCC"
        Me.lblCC.Size = New System.Drawing.Size(25, 13)
        Me.lblCC.TabIndex = 0
        Me.lblCC.Text = "CC"
        '
        'btnSearchHistory
        '
        Me.btnSearchHistory.BackColor = System.Drawing.Color.White
        Me.btnSearchHistory.Image = My.Resources.Resources.history
        Me.btnSearchHistory.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSearchHistory.LngId = CType(2255, Long)
        Me.btnSearchHistory.Name = "btnSearchHistory"
        Me.btnSearchHistory.Size = New System.Drawing.Size(125, 22)
        Me.btnSearchHistory.Text = "History"
        '
        'btnSrchReport
        '
        Me.btnSrchReport.BackColor = System.Drawing.Color.White
        Me.btnSrchReport.Image = My.Resources.Resources.Report
        Me.btnSrchReport.LngId = CType(1766, Long)
        Me.btnSrchReport.Name = "btnSrchReport"
        Me.btnSrchReport.Size = New System.Drawing.Size(125, 22)
        Me.btnSrchReport.Text = "Search report"
        '
        'Panel8
        '
        Me.Panel8.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel8.Location = New System.Drawing.Point(492, 0)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(10, 23)
        Me.Panel8.TabIndex = 40
        '
        'Panel6
        '
        Me.Panel6.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel6.Location = New System.Drawing.Point(771, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(13, 23)
        Me.Panel6.TabIndex = 37
        '
        'btnExit
        '
        Me.btnExit.AllowDrag = False
        Me.btnExit.BackColor = System.Drawing.Color.White
        Me.btnExit.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnExit.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnExit.ButtonText = "1999"
        Me.btnExit.Checked = False
        Me.btnExit.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnExit.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnExit.DrawEdge = True
        Me.btnExit.FixedBackColor = System.Drawing.Color.White
        Me.btnExit.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnExit.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExit.GlowEnabled = False
        Me.btnExit.Image = My.Resources.Resources.door_open_in
        Me.btnExit.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnExit.LngId = CType(1999, Long)
        Me.btnExit.Location = New System.Drawing.Point(373, 0)
        Me.btnExit.Margin = New System.Windows.Forms.Padding(0)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.PaintBorder = True
        Me.btnExit.ShowFocus = True
        Me.btnExit.Size = New System.Drawing.Size(119, 23)
        Me.btnExit.TabIndex = 38
        Me.btnExit.Text = "Close"
        Me.btnExit.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.rigthOfImage
        Me.btnExit.ToolTip = ""
        Me.btnExit.UseFixedBackColor = False
        '
        'btnFindInResult
        '
        Me.btnFindInResult.AllowDrag = False
        Me.btnFindInResult.BackColor = System.Drawing.Color.White
        Me.btnFindInResult.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnFindInResult.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnFindInResult.ButtonText = "2632"
        Me.btnFindInResult.Checked = False
        Me.btnFindInResult.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnFindInResult.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnFindInResult.DrawEdge = True
        Me.btnFindInResult.FixedBackColor = System.Drawing.Color.White
        Me.btnFindInResult.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnFindInResult.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.btnFindInResult.GlowEnabled = False
        Me.btnFindInResult.Image = My.Resources.Resources.magnifier_history_left
        Me.btnFindInResult.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnFindInResult.LngId = CType(2632, Long)
        Me.btnFindInResult.Location = New System.Drawing.Point(502, 0)
        Me.btnFindInResult.Margin = New System.Windows.Forms.Padding(0)
        Me.btnFindInResult.Name = "btnFindInResult"
        Me.btnFindInResult.PaintBorder = True
        Me.btnFindInResult.ShowFocus = True
        Me.btnFindInResult.Size = New System.Drawing.Size(140, 23)
        Me.btnFindInResult.TabIndex = 39
        Me.btnFindInResult.Text = "Find in Result"
        Me.btnFindInResult.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.rigthOfImage
        Me.btnFindInResult.ToolTip = ""
        Me.btnFindInResult.UseFixedBackColor = False
        '
        'btnStartSearch
        '
        Me.btnStartSearch.AllowDrag = False
        Me.btnStartSearch.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnStartSearch.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnStartSearch.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnStartSearch.ButtonText = "985"
        Me.btnStartSearch.Checked = False
        Me.btnStartSearch.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnStartSearch.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnStartSearch.DrawEdge = True
        Me.btnStartSearch.FixedBackColor = System.Drawing.Color.WhiteSmoke
        Me.btnStartSearch.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnStartSearch.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStartSearch.GlowEnabled = False
        Me.btnStartSearch.Image = My.Resources.Resources.magnifier_left
        Me.btnStartSearch.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnStartSearch.LngId = CType(985, Long)
        Me.btnStartSearch.Location = New System.Drawing.Point(652, 0)
        Me.btnStartSearch.Margin = New System.Windows.Forms.Padding(0)
        Me.btnStartSearch.Name = "btnStartSearch"
        Me.btnStartSearch.PaintBorder = True
        Me.btnStartSearch.ShowFocus = True
        Me.btnStartSearch.Size = New System.Drawing.Size(119, 23)
        Me.btnStartSearch.TabIndex = 24
        Me.btnStartSearch.Text = "Find"
        Me.btnStartSearch.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.rigthOfImage
        Me.btnStartSearch.ToolTip = ""
        Me.btnStartSearch.UseFixedBackColor = False
        '
        'btnClear
        '
        Me.btnClear.AllowDrag = False
        Me.btnClear.BackColor = System.Drawing.Color.White
        Me.btnClear.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnClear.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnClear.ButtonText = "270"
        Me.btnClear.Checked = False
        Me.btnClear.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnClear.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnClear.DrawEdge = True
        Me.btnClear.FixedBackColor = System.Drawing.Color.White
        Me.btnClear.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnClear.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClear.GlowEnabled = False
        Me.btnClear.Image = My.Resources.Resources.eraser
        Me.btnClear.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnClear.IsForToolStrip = True
        Me.btnClear.LngId = CType(270, Long)
        Me.btnClear.Location = New System.Drawing.Point(588, 0)
        Me.btnClear.Margin = New System.Windows.Forms.Padding(0)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.PaintBorder = True
        Me.btnClear.ShowFocus = True
        Me.btnClear.Size = New System.Drawing.Size(86, 23)
        Me.btnClear.TabIndex = 35
        Me.btnClear.Text = "Clear"
        Me.btnClear.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.btnClear.ToolTip = ""
        Me.btnClear.UseFixedBackColor = False
        '
        'btnSaveAs
        '
        Me.btnSaveAs.AllowDrag = False
        Me.btnSaveAs.BackColor = System.Drawing.Color.White
        Me.btnSaveAs.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnSaveAs.BackGroundStyle = Common.Controls.SipToolStripDropDownButtonControl.SipToolButtonBGStyle.flat
        Me.btnSaveAs.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnSaveAs.ButtonText = "1509"
        Me.btnSaveAs.Checked = False
        Me.btnSaveAs.CheckStyle = Common.Controls.SipContextMenu.CheckType.Radio
        Me.btnSaveAs.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnSaveAs.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnSaveAs.DrawEdge = True
        Me.btnSaveAs.DropDownStyle = Common.Controls.SipDropDownButton.SipDropDownButtonStyle.DropDownButton
        Me.btnSaveAs.FixedBackColor = System.Drawing.Color.White
        Me.btnSaveAs.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnSaveAs.FixedText = False
        Me.btnSaveAs.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSaveAs.GlowEnabled = False
        Me.btnSaveAs.Image = My.Resources.Resources.disk__pencil
        Me.btnSaveAs.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnSaveAs.IsForToolStrip = True
        Me.btnSaveAs.ItemHeight = 20
        Me.btnSaveAs.LngId = CType(0, Long)
        Me.btnSaveAs.Location = New System.Drawing.Point(393, 0)
        Me.btnSaveAs.Margin = New System.Windows.Forms.Padding(0)
        Me.btnSaveAs.MinimumSize = New System.Drawing.Size(20, 20)
        Me.btnSaveAs.Name = "btnSaveAs"
        Me.btnSaveAs.PaintBorder = True
        Me.btnSaveAs.SelectedItem = ""
        Me.btnSaveAs.SelectedKey = ""
        Me.btnSaveAs.ShowArrow = True
        Me.btnSaveAs.ShowCheck = False
        Me.btnSaveAs.ShowFocus = True
        Me.btnSaveAs.ShowImage = True
        Me.btnSaveAs.Size = New System.Drawing.Size(195, 23)
        Me.btnSaveAs.TabIndex = 32
        Me.btnSaveAs.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.btnSaveAs.ToolTip = ""
        Me.btnSaveAs.UseFixedBackColor = False
        '
        'btnTools
        '
        Me.btnTools.AllowDrag = False
        Me.btnTools.BackColor = System.Drawing.Color.White
        Me.btnTools.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnTools.BackGroundStyle = Common.Controls.SipToolStripDropDownButtonControl.SipToolButtonBGStyle.flat
        Me.btnTools.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnTools.ButtonText = "1001"
        Me.btnTools.Checked = False
        Me.btnTools.CheckStyle = Common.Controls.SipContextMenu.CheckType.Radio
        Me.btnTools.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnTools.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnTools.DrawEdge = True
        Me.btnTools.DropDownStyle = Common.Controls.SipDropDownButton.SipDropDownButtonStyle.DropDownButton
        Me.btnTools.FixedBackColor = System.Drawing.Color.White
        Me.btnTools.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnTools.FixedText = True
        Me.btnTools.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTools.GlowEnabled = False
        Me.btnTools.Image = My.Resources.Resources.wrench
        Me.btnTools.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnTools.IsForToolStrip = True
        Me.btnTools.ItemHeight = 20
        Me.btnTools.LngId = CType(1001, Long)
        Me.btnTools.Location = New System.Drawing.Point(674, 0)
        Me.btnTools.Margin = New System.Windows.Forms.Padding(0)
        Me.btnTools.MinimumSize = New System.Drawing.Size(23, 20)
        Me.btnTools.Name = "btnTools"
        Me.btnTools.PaintBorder = True
        Me.btnTools.SelectedItem = "Tools"
        Me.btnTools.SelectedKey = ""
        Me.btnTools.ShowArrow = True
        Me.btnTools.ShowCheck = False
        Me.btnTools.ShowFocus = True
        Me.btnTools.ShowImage = True
        Me.btnTools.Size = New System.Drawing.Size(84, 23)
        Me.btnTools.TabIndex = 36
        Me.btnTools.Text = "Tools"
        Me.btnTools.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.btnTools.ToolTip = ""
        Me.btnTools.UseFixedBackColor = False
        '
        'btnSave
        '
        Me.btnSave.AllowDrag = False
        Me.btnSave.BackColor = System.Drawing.Color.White
        Me.btnSave.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnSave.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnSave.ButtonText = "211"
        Me.btnSave.Checked = False
        Me.btnSave.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnSave.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnSave.DrawEdge = True
        Me.btnSave.FixedBackColor = System.Drawing.Color.White
        Me.btnSave.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnSave.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.GlowEnabled = False
        Me.btnSave.Image = My.Resources.Resources.disk
        Me.btnSave.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnSave.IsForToolStrip = True
        Me.btnSave.LngId = CType(211, Long)
        Me.btnSave.Location = New System.Drawing.Point(293, 0)
        Me.btnSave.Margin = New System.Windows.Forms.Padding(0)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.PaintBorder = True
        Me.btnSave.ShowFocus = True
        Me.btnSave.Size = New System.Drawing.Size(100, 23)
        Me.btnSave.TabIndex = 31
        Me.btnSave.Text = "Save"
        Me.btnSave.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.btnSave.ToolTip = ""
        Me.btnSave.UseFixedBackColor = False
        '
        'btnOpenSearch
        '
        Me.btnOpenSearch.AllowDrag = False
        Me.btnOpenSearch.BackColor = System.Drawing.Color.White
        Me.btnOpenSearch.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnOpenSearch.BackGroundStyle = Common.Controls.SipToolStripDropDownButtonControl.SipToolButtonBGStyle.flat
        Me.btnOpenSearch.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnOpenSearch.ButtonText = "13"
        Me.btnOpenSearch.Checked = False
        Me.btnOpenSearch.CheckStyle = Common.Controls.SipContextMenu.CheckType.Radio
        Me.btnOpenSearch.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnOpenSearch.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnOpenSearch.DrawEdge = True
        Me.btnOpenSearch.DropDownStyle = Common.Controls.SipDropDownButton.SipDropDownButtonStyle.DropDownButton
        Me.btnOpenSearch.FixedBackColor = System.Drawing.Color.White
        Me.btnOpenSearch.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnOpenSearch.FixedText = False
        Me.btnOpenSearch.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOpenSearch.GlowEnabled = False
        Me.btnOpenSearch.Image = My.Resources.Resources.folder_horizontal_open
        Me.btnOpenSearch.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnOpenSearch.IsForToolStrip = True
        Me.btnOpenSearch.ItemHeight = 20
        Me.btnOpenSearch.LngId = CType(0, Long)
        Me.btnOpenSearch.Location = New System.Drawing.Point(155, 0)
        Me.btnOpenSearch.Margin = New System.Windows.Forms.Padding(0)
        Me.btnOpenSearch.MinimumSize = New System.Drawing.Size(20, 20)
        Me.btnOpenSearch.Name = "btnOpenSearch"
        Me.btnOpenSearch.PaintBorder = True
        Me.btnOpenSearch.SelectedItem = ""
        Me.btnOpenSearch.SelectedKey = ""
        Me.btnOpenSearch.ShowArrow = True
        Me.btnOpenSearch.ShowCheck = False
        Me.btnOpenSearch.ShowFocus = True
        Me.btnOpenSearch.ShowImage = True
        Me.btnOpenSearch.Size = New System.Drawing.Size(138, 23)
        Me.btnOpenSearch.TabIndex = 30
        Me.btnOpenSearch.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.btnOpenSearch.ToolTip = ""
        Me.btnOpenSearch.UseFixedBackColor = False
        '
        'pnlHead
        '
        Me.pnlHead.Controls.Add(Me.btnSpace2)
        Me.pnlHead.Controls.Add(Me.btnTools)
        Me.pnlHead.Controls.Add(Me.btnClear)
        Me.pnlHead.Controls.Add(Me.btnSaveAs)
        Me.pnlHead.Controls.Add(Me.btnSave)
        Me.pnlHead.Controls.Add(Me.btnOpenSearch)
        Me.pnlHead.Controls.Add(Me.btnChkStd)
        Me.pnlHead.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHead.Location = New System.Drawing.Point(0, 0)
        Me.pnlHead.Name = "pnlHead"
        Me.pnlHead.Size = New System.Drawing.Size(784, 23)
        Me.pnlHead.TabIndex = 1
        '
        'btnSpace2
        '
        Me.btnSpace2.AllowDrag = False
        Me.btnSpace2.BackColor = System.Drawing.Color.White
        Me.btnSpace2.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnSpace2.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnSpace2.ButtonText = ""
        Me.btnSpace2.Checked = False
        Me.btnSpace2.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnSpace2.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnSpace2.DrawEdge = True
        Me.btnSpace2.FixedBackColor = System.Drawing.Color.White
        Me.btnSpace2.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnSpace2.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnSpace2.GlowEnabled = False
        Me.btnSpace2.Image = Nothing
        Me.btnSpace2.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnSpace2.IsForToolStrip = True
        Me.btnSpace2.LngId = CType(0, Long)
        Me.btnSpace2.Location = New System.Drawing.Point(758, 0)
        Me.btnSpace2.Margin = New System.Windows.Forms.Padding(0)
        Me.btnSpace2.Name = "btnSpace2"
        Me.btnSpace2.PaintBorder = True
        Me.btnSpace2.ShowFocus = True
        Me.btnSpace2.Size = New System.Drawing.Size(110, 23)
        Me.btnSpace2.TabIndex = 45
        Me.btnSpace2.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.btnSpace2.ToolTip = ""
        Me.btnSpace2.UseFixedBackColor = False
        '
        'btnChkStd
        '
        Me.btnChkStd.AllowDrag = False
        Me.btnChkStd.BackColor = System.Drawing.Color.White
        Me.btnChkStd.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnChkStd.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.check
        Me.btnChkStd.ButtonText = ""
        Me.btnChkStd.Checked = False
        Me.btnChkStd.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnChkStd.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnChkStd.DrawEdge = True
        Me.btnChkStd.FixedBackColor = System.Drawing.Color.White
        Me.btnChkStd.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnChkStd.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.btnChkStd.GlowEnabled = False
        Me.btnChkStd.Image = Nothing
        Me.btnChkStd.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnChkStd.IsForToolStrip = True
        Me.btnChkStd.LngId = CType(2423, Long)
        Me.btnChkStd.Location = New System.Drawing.Point(0, 0)
        Me.btnChkStd.Margin = New System.Windows.Forms.Padding(0)
        Me.btnChkStd.Name = "btnChkStd"
        Me.btnChkStd.PaintBorder = True
        Me.btnChkStd.ShowFocus = True
        Me.btnChkStd.Size = New System.Drawing.Size(155, 23)
        Me.btnChkStd.TabIndex = 43
        Me.btnChkStd.Text = "Show on start"
        Me.btnChkStd.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.btnChkStd.ToolTip = ""
        Me.btnChkStd.UseFixedBackColor = False
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnSimple2Adv)
        Me.pnlBottom.Controls.Add(Me.Panel13)
        Me.pnlBottom.Controls.Add(Me.btnExit)
        Me.pnlBottom.Controls.Add(Me.Panel8)
        Me.pnlBottom.Controls.Add(Me.btnFindInResult)
        Me.pnlBottom.Controls.Add(Me.Panel5)
        Me.pnlBottom.Controls.Add(Me.btnStartSearch)
        Me.pnlBottom.Controls.Add(Me.Panel6)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 736)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(784, 23)
        Me.pnlBottom.TabIndex = 2
        '
        'btnSimple2Adv
        '
        Me.btnSimple2Adv.AllowDrag = False
        Me.btnSimple2Adv.BackColor = System.Drawing.Color.White
        Me.btnSimple2Adv.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnSimple2Adv.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnSimple2Adv.ButtonText = "2694"
        Me.btnSimple2Adv.Checked = False
        Me.btnSimple2Adv.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnSimple2Adv.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSimple2Adv.DrawEdge = True
        Me.btnSimple2Adv.FixedBackColor = System.Drawing.Color.White
        Me.btnSimple2Adv.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnSimple2Adv.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSimple2Adv.GlowEnabled = False
        Me.btnSimple2Adv.Image = My.Resources.Resources.back
        Me.btnSimple2Adv.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnSimple2Adv.LngId = CType(2694, Long)
        Me.btnSimple2Adv.Location = New System.Drawing.Point(186, 0)
        Me.btnSimple2Adv.Margin = New System.Windows.Forms.Padding(0)
        Me.btnSimple2Adv.Name = "btnSimple2Adv"
        Me.btnSimple2Adv.PaintBorder = True
        Me.btnSimple2Adv.ShowFocus = True
        Me.btnSimple2Adv.Size = New System.Drawing.Size(177, 23)
        Me.btnSimple2Adv.TabIndex = 43
        Me.btnSimple2Adv.Text = "To advanced search"
        Me.btnSimple2Adv.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.rigthOfImage
        Me.btnSimple2Adv.ToolTip = ""
        Me.btnSimple2Adv.UseFixedBackColor = False
        '
        'Panel13
        '
        Me.Panel13.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel13.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel13.Location = New System.Drawing.Point(363, 0)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(10, 23)
        Me.Panel13.TabIndex = 42
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel5.Location = New System.Drawing.Point(642, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(10, 23)
        Me.Panel5.TabIndex = 41
        '
        'pnlLeft
        '
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 23)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(10, 713)
        Me.pnlLeft.TabIndex = 3
        '
        'pnlRight
        '
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlRight.Location = New System.Drawing.Point(774, 23)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(10, 713)
        Me.pnlRight.TabIndex = 4
        '
        'pnlMiddle
        '
        Me.pnlMiddle.Controls.Add(Me.tabCtrlSearch)
        Me.pnlMiddle.Controls.Add(Me.pnlHeaderBorder)
        Me.pnlMiddle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMiddle.Location = New System.Drawing.Point(10, 23)
        Me.pnlMiddle.Name = "pnlMiddle"
        Me.pnlMiddle.Size = New System.Drawing.Size(764, 713)
        Me.pnlMiddle.TabIndex = 5
        '
        'pnlHeaderBorder
        '
        Me.pnlHeaderBorder.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeaderBorder.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeaderBorder.Name = "pnlHeaderBorder"
        Me.pnlHeaderBorder.Size = New System.Drawing.Size(764, 5)
        Me.pnlHeaderBorder.TabIndex = 1
        '
        'SearchAreaDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 759)
        Me.Controls.Add(Me.pnlMiddle)
        Me.Controls.Add(Me.pnlRight)
        Me.Controls.Add(Me.pnlLeft)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlHead)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(800, 753)
        Me.Name = "SearchAreaDialog"
        Me.Text = "Search4ip"
        Me.tabCtrlSearch.ResumeLayout(False)
        Me.tabAdvSearch.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.pnlLeftBarWithSpace.ResumeLayout(False)
        Me.pnlLeftBar.ResumeLayout(False)
        CType(Me.btnAddFldPub, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnDocCmt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnFamCmt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPublicSegment.ResumeLayout(False)
        CType(Me.btnPubSgtSrch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnPublicSegment, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnResultSet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel7.ResumeLayout(False)
        CType(Me.btnNewCont, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        CType(Me.btnShowResSetAppend, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnAppendResSet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        CType(Me.btnShowResSetSave, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnSaveResSet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnAddSavedSearch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnPatentunit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnLegStatEval, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnIPC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnLegStat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnKindOfDoc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnCountry, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnInventor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnApplicant, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnPeriod, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnPhrase, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabSimpleSearch.ResumeLayout(False)
        Me.tabSimpleSearch.PerformLayout()
        Me.tabPatNoSearch.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.txtPatNo.ResumeLayout(False)
        CType(Me.SipSimpleButton1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.btnExit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnFindInResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnStartSearch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnClear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnSaveAs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnTools, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnSave, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnOpenSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHead.ResumeLayout(False)
        CType(Me.btnSpace2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnChkStd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBottom.ResumeLayout(False)
        CType(Me.btnSimple2Adv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMiddle.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
