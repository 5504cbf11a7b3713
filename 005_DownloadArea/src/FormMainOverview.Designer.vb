Imports System.ComponentModel
Imports Common
Imports Common.Controls
Partial Class FormMainOverView
    Inherits RentaRia.InavBaseForm


    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMainOverView))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DownloadCSVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExcelExportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WordExportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PDFExportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChangePwdToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FolderSelectionAndAdministrationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FolderAssignmentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetReadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MarkReadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MarkAllReadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetUnReadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MarkUnReadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MarkAllUnreadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetNotRelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MarkNotRelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MarkAllNotRelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.CopyMarkedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImageViewerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AbstractToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FamCmtToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HighlightingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.OnePerFamToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ColumnsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FindToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenResearchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ManageResearchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PatentNumberToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CitationsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CleverSearchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResultToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NextToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Next50ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Next500ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Next5000ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NextCompleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.ResultSetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResultSetSortOrderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExtrasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ShowPatentViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetToTopToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SearchHistoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowHighlightingMenuToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StartPageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ApplicantGroupingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ApplicantRelationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.OpenKeyWordsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnalyseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TopIPCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TopIpcToolStripMenuItemAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.TopIpcToolStripMenuItemSelected = New System.Windows.Forms.ToolStripMenuItem()
        Me.TopIpcToolStripMenuItemVisible = New System.Windows.Forms.ToolStripMenuItem()
        Me.TopIpcToolStripMenuItemRead = New System.Windows.Forms.ToolStripMenuItem()
        Me.TopIpcToolStripMenuItemNotRel = New System.Windows.Forms.ToolStripMenuItem()
        Me.TopIpcToolStripMenuItemUnread = New System.Windows.Forms.ToolStripMenuItem()
        Me.TopCPCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TopCPCToolStripMenuItemAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.TopCPCToolStripMenuItemSelected = New System.Windows.Forms.ToolStripMenuItem()
        Me.TopCPCToolStripMenuItemVisible = New System.Windows.Forms.ToolStripMenuItem()
        Me.TopCPCToolStripMenuItemRead = New System.Windows.Forms.ToolStripMenuItem()
        Me.TopCPCToolStripMenuItemNotRel = New System.Windows.Forms.ToolStripMenuItem()
        Me.TopCPCToolStripMenuItemUnread = New System.Windows.Forms.ToolStripMenuItem()
        Me.TopAppToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TopAppUserClassToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.GraphicalAnlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GraphicalAnlToolStripMenuItemAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.GraphicalAnlToolStripMenuItemSelected = New System.Windows.Forms.ToolStripMenuItem()
        Me.GraphicalAnlToolStripMenuItemVisible = New System.Windows.Forms.ToolStripMenuItem()
        Me.GraphicalAnlToolStripMenuItemRead = New System.Windows.Forms.ToolStripMenuItem()
        Me.GraphicalAnlToolStripMenuItemNotRel = New System.Windows.Forms.ToolStripMenuItem()
        Me.GraphicalAnlToolStripMenuItemUnread = New System.Windows.Forms.ToolStripMenuItem()
        Me.AdministrationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ManageProjectsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ManageProcessesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AssignTasksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ManageWorkFlowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ManageAutosearchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpDropdownToolStripMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChangeLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Check4UpdateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.AutoLoginToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LanguageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LngDEToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LngENToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonOpenResearch = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripTextBoxPatentNumber = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripButtonOpenPatentNumber = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDlgSearchPatentNumber = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonCitations = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonSearchHistory = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripDropDownButtonSearchMore = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripButtonMoreAmount1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButtonMoreAmount2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButtonMoreAmount3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButtonMoreComplete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButtonSearchMoreSwitch = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonFilterOnOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripDropDownButtonFilter = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripButtonShowUnRead = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButtonShowRead = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButtonShowNotRel = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripDropDownButtonAutoPageEvent = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripMenuItemAutoPageTimerInterval1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemAutoPageTimerInterval2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemAutoPageTimerInterval3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemAutoPageTimerInterval4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButtonAutoPageEventSwitch = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButtonFolderSelectionAndAdministration = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonFolderAssignment = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonShowDlgHighlighting = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonApplicantGrouping = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonOpenKeyWords = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonCleverSearch = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDashBoard = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonZoomUp = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonZoomDown = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonExitImager = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mainBigImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.statBar = New System.Windows.Forms.StatusStrip()
        Me.lblStat = New Common.Controls.SipToolStripProgressBar()
        Me.lblTarDb = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblResult = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblLoaded = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblShown = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblSelected = New System.Windows.Forms.ToolStripStatusLabel()
        Me.mainSmallImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlDistanceBar = New System.Windows.Forms.Panel()
        Me.ctrlDwnldLst = New DownloadArea.SipResultList()
        Me.colRank = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colBlank = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colReadStat = New Common.Controls.SipImageColumn()
        Me.colDocCmt = New Common.Controls.SipImageColumn()
        Me.colDocNo = New Common.Controls.SipDropDownColumn()
        Me.colLs = New Common.Controls.SipImageColumn()
        Me.colPdf = New Common.Controls.SipImageColumn()
        Me.colDocLnk = New Common.Controls.SipImageColumn()
        Me.colFiled = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPublished = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colGranted = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPrio = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colApp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colInv = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAppNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFamSgtUsr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFamSgt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCitationFrw = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.KopierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.statBar.SuspendLayout()
        CType(Me.ctrlDwnldLst, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.FolderToolStripMenuItem, Me.EditToolStripMenuItem, Me.ViewToolStripMenuItem, Me.FindToolStripMenuItem, Me.ResultToolStripMenuItem, Me.ExtrasToolStripMenuItem, Me.AnalyseToolStripMenuItem, Me.AdministrationToolStripMenuItem, Me.AboutToolStripMenuItem, Me.HelpDropdownToolStripMenu})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(3, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(1176, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExportAsToolStripMenuItem, Me.ClearToolStripMenuItem, Me.ChangePwdToolStripMenuItem, Me.ToolStripSeparator8, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(46, 20)
        Me.FileToolStripMenuItem.Text = "Datei"
        '
        'ExportAsToolStripMenuItem
        '
        Me.ExportAsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DownloadCSVToolStripMenuItem, Me.ExcelExportToolStripMenuItem, Me.WordExportToolStripMenuItem, Me.PDFExportToolStripMenuItem})
        Me.ExportAsToolStripMenuItem.Image = My.Resources.Resources.File_Export
        Me.ExportAsToolStripMenuItem.Name = "ExportAsToolStripMenuItem"
        Me.ExportAsToolStripMenuItem.Size = New System.Drawing.Size(161, 22)
        Me.ExportAsToolStripMenuItem.Text = "Export"
        '
        'DownloadCSVToolStripMenuItem
        '
        Me.DownloadCSVToolStripMenuItem.Image = My.Resources.Resources.CSV_File
        Me.DownloadCSVToolStripMenuItem.Name = "DownloadCSVToolStripMenuItem"
        Me.DownloadCSVToolStripMenuItem.Size = New System.Drawing.Size(140, 22)
        Me.DownloadCSVToolStripMenuItem.Text = "CSV-File"
        '
        'ExcelExportToolStripMenuItem
        '
        Me.ExcelExportToolStripMenuItem.Image = My.Resources.Resources.Excel_Export
        Me.ExcelExportToolStripMenuItem.Name = "ExcelExportToolStripMenuItem"
        Me.ExcelExportToolStripMenuItem.Size = New System.Drawing.Size(140, 22)
        Me.ExcelExportToolStripMenuItem.Text = "Excel Export"
        '
        'WordExportToolStripMenuItem
        '
        Me.WordExportToolStripMenuItem.Image = My.Resources.Resources.Word_Export
        Me.WordExportToolStripMenuItem.Name = "WordExportToolStripMenuItem"
        Me.WordExportToolStripMenuItem.Size = New System.Drawing.Size(140, 22)
        Me.WordExportToolStripMenuItem.Text = "Word Export"
        '
        'PDFExportToolStripMenuItem
        '
        Me.PDFExportToolStripMenuItem.Image = My.Resources.Resources.PDF_20
        Me.PDFExportToolStripMenuItem.Name = "PDFExportToolStripMenuItem"
        Me.PDFExportToolStripMenuItem.Size = New System.Drawing.Size(140, 22)
        Me.PDFExportToolStripMenuItem.Text = "PDF"
        '
        'ClearToolStripMenuItem
        '
        Me.ClearToolStripMenuItem.Image = My.Resources.Resources.clearlist
        Me.ClearToolStripMenuItem.Name = "ClearToolStripMenuItem"
        Me.ClearToolStripMenuItem.Size = New System.Drawing.Size(161, 22)
        Me.ClearToolStripMenuItem.Text = "Leeren"
        '
        'ChangePwdToolStripMenuItem
        '
        Me.ChangePwdToolStripMenuItem.Image = My.Resources.Resources.PasswordLock
        Me.ChangePwdToolStripMenuItem.Name = "ChangePwdToolStripMenuItem"
        Me.ChangePwdToolStripMenuItem.Size = New System.Drawing.Size(161, 22)
        Me.ChangePwdToolStripMenuItem.Text = "Passwort ändern"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(158, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Image = My.Resources.Resources.LogOFF
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(161, 22)
        Me.ExitToolStripMenuItem.Text = "Abmelden"
        '
        'FolderToolStripMenuItem
        '
        Me.FolderToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FolderSelectionAndAdministrationToolStripMenuItem, Me.FolderAssignmentToolStripMenuItem})
        Me.FolderToolStripMenuItem.Name = "FolderToolStripMenuItem"
        Me.FolderToolStripMenuItem.Size = New System.Drawing.Size(56, 20)
        Me.FolderToolStripMenuItem.Text = "Ordner"
        '
        'FolderSelectionAndAdministrationToolStripMenuItem
        '
        Me.FolderSelectionAndAdministrationToolStripMenuItem.Image = My.Resources.Resources.SimpleFolder
        Me.FolderSelectionAndAdministrationToolStripMenuItem.Name = "FolderSelectionAndAdministrationToolStripMenuItem"
        Me.FolderSelectionAndAdministrationToolStripMenuItem.Size = New System.Drawing.Size(249, 22)
        Me.FolderSelectionAndAdministrationToolStripMenuItem.Text = "Ordner Auswahl / Administration"
        '
        'FolderAssignmentToolStripMenuItem
        '
        Me.FolderAssignmentToolStripMenuItem.Image = My.Resources.Resources.AssignFolder
        Me.FolderAssignmentToolStripMenuItem.Name = "FolderAssignmentToolStripMenuItem"
        Me.FolderAssignmentToolStripMenuItem.Size = New System.Drawing.Size(249, 22)
        Me.FolderAssignmentToolStripMenuItem.Text = "In Ordner zuordnen"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetReadToolStripMenuItem, Me.SetUnReadToolStripMenuItem, Me.SetNotRelToolStripMenuItem, Me.ToolStripSeparator3, Me.CopyMarkedToolStripMenuItem, Me.KopierenToolStripMenuItem})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(75, 20)
        Me.EditToolStripMenuItem.Text = "Bearbeiten"
        '
        'SetReadToolStripMenuItem
        '
        Me.SetReadToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MarkReadToolStripMenuItem, Me.MarkAllReadToolStripMenuItem})
        Me.SetReadToolStripMenuItem.Name = "SetReadToolStripMenuItem"
        Me.SetReadToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.SetReadToolStripMenuItem.Text = "Als gelesen markieren"
        '
        'MarkReadToolStripMenuItem
        '
        Me.MarkReadToolStripMenuItem.Name = "MarkReadToolStripMenuItem"
        Me.MarkReadToolStripMenuItem.Size = New System.Drawing.Size(133, 22)
        Me.MarkReadToolStripMenuItem.Text = "Markierte"
        '
        'MarkAllReadToolStripMenuItem
        '
        Me.MarkAllReadToolStripMenuItem.Name = "MarkAllReadToolStripMenuItem"
        Me.MarkAllReadToolStripMenuItem.Size = New System.Drawing.Size(133, 22)
        Me.MarkAllReadToolStripMenuItem.Text = "Angezeigte"
        '
        'SetUnReadToolStripMenuItem
        '
        Me.SetUnReadToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MarkUnReadToolStripMenuItem, Me.MarkAllUnreadToolStripMenuItem})
        Me.SetUnReadToolStripMenuItem.Name = "SetUnReadToolStripMenuItem"
        Me.SetUnReadToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.SetUnReadToolStripMenuItem.Text = "Als ungelesen markieren"
        '
        'MarkUnReadToolStripMenuItem
        '
        Me.MarkUnReadToolStripMenuItem.Name = "MarkUnReadToolStripMenuItem"
        Me.MarkUnReadToolStripMenuItem.Size = New System.Drawing.Size(133, 22)
        Me.MarkUnReadToolStripMenuItem.Text = "Markierte"
        '
        'MarkAllUnreadToolStripMenuItem
        '
        Me.MarkAllUnreadToolStripMenuItem.Name = "MarkAllUnreadToolStripMenuItem"
        Me.MarkAllUnreadToolStripMenuItem.Size = New System.Drawing.Size(133, 22)
        Me.MarkAllUnreadToolStripMenuItem.Text = "Angezeigte"
        '
        'SetNotRelToolStripMenuItem
        '
        Me.SetNotRelToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MarkNotRelToolStripMenuItem, Me.MarkAllNotRelToolStripMenuItem})
        Me.SetNotRelToolStripMenuItem.Name = "SetNotRelToolStripMenuItem"
        Me.SetNotRelToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.SetNotRelToolStripMenuItem.Text = "Als nicht relevant markieren"
        '
        'MarkNotRelToolStripMenuItem
        '
        Me.MarkNotRelToolStripMenuItem.Name = "MarkNotRelToolStripMenuItem"
        Me.MarkNotRelToolStripMenuItem.Size = New System.Drawing.Size(133, 22)
        Me.MarkNotRelToolStripMenuItem.Text = "Markierte"
        '
        'MarkAllNotRelToolStripMenuItem
        '
        Me.MarkAllNotRelToolStripMenuItem.Name = "MarkAllNotRelToolStripMenuItem"
        Me.MarkAllNotRelToolStripMenuItem.Size = New System.Drawing.Size(133, 22)
        Me.MarkAllNotRelToolStripMenuItem.Text = "Angezeigte"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(218, 6)
        '
        'CopyMarkedToolStripMenuItem
        '
        Me.CopyMarkedToolStripMenuItem.Image = My.Resources.Resources.copy
        Me.CopyMarkedToolStripMenuItem.Name = "CopyMarkedToolStripMenuItem"
        Me.CopyMarkedToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.CopyMarkedToolStripMenuItem.Text = "Kopieren"
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImageViewerToolStripMenuItem, Me.ImageToolStripMenuItem, Me.AbstractToolStripMenuItem, Me.FamCmtToolStripMenuItem, Me.HighlightingToolStripMenuItem, Me.ToolStripSeparator9, Me.OnePerFamToolStripMenuItem, Me.ToolStripSeparator1, Me.ColumnsToolStripMenuItem})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(59, 20)
        Me.ViewToolStripMenuItem.Text = "Ansicht"
        '
        'ImageViewerToolStripMenuItem
        '
        Me.ImageViewerToolStripMenuItem.Checked = True
        Me.ImageViewerToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ImageViewerToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ImageViewerToolStripMenuItem.Name = "ImageViewerToolStripMenuItem"
        Me.ImageViewerToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.ImageViewerToolStripMenuItem.Text = "Bildkachel"
        '
        'ImageToolStripMenuItem
        '
        Me.ImageToolStripMenuItem.Checked = True
        Me.ImageToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ImageToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ImageToolStripMenuItem.Name = "ImageToolStripMenuItem"
        Me.ImageToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.ImageToolStripMenuItem.Text = "Bild"
        '
        'AbstractToolStripMenuItem
        '
        Me.AbstractToolStripMenuItem.Checked = True
        Me.AbstractToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AbstractToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.AbstractToolStripMenuItem.Name = "AbstractToolStripMenuItem"
        Me.AbstractToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.AbstractToolStripMenuItem.Text = "Zusammenfassung"
        '
        'FamCmtToolStripMenuItem
        '
        Me.FamCmtToolStripMenuItem.Checked = True
        Me.FamCmtToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FamCmtToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.FamCmtToolStripMenuItem.Name = "FamCmtToolStripMenuItem"
        Me.FamCmtToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.FamCmtToolStripMenuItem.Text = "Firmenabstract"
        '
        'HighlightingToolStripMenuItem
        '
        Me.HighlightingToolStripMenuItem.Checked = True
        Me.HighlightingToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.HighlightingToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.HighlightingToolStripMenuItem.Name = "HighlightingToolStripMenuItem"
        Me.HighlightingToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.HighlightingToolStripMenuItem.Text = "Highlighting"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(179, 6)
        '
        'OnePerFamToolStripMenuItem
        '
        Me.OnePerFamToolStripMenuItem.Checked = True
        Me.OnePerFamToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.OnePerFamToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.OnePerFamToolStripMenuItem.Name = "OnePerFamToolStripMenuItem"
        Me.OnePerFamToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.OnePerFamToolStripMenuItem.Text = "Ein Familienmitglied"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(179, 6)
        '
        'ColumnsToolStripMenuItem
        '
        Me.ColumnsToolStripMenuItem.Name = "ColumnsToolStripMenuItem"
        Me.ColumnsToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.ColumnsToolStripMenuItem.Text = "Weitere Felder"
        '
        'FindToolStripMenuItem
        '
        Me.FindToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenResearchToolStripMenuItem, Me.ManageResearchToolStripMenuItem, Me.PatentNumberToolStripMenuItem, Me.CitationsToolStripMenuItem, Me.CleverSearchToolStripMenuItem})
        Me.FindToolStripMenuItem.Name = "FindToolStripMenuItem"
        Me.FindToolStripMenuItem.Size = New System.Drawing.Size(51, 20)
        Me.FindToolStripMenuItem.Text = "Suche"
        '
        'OpenResearchToolStripMenuItem
        '
        Me.OpenResearchToolStripMenuItem.Image = My.Resources.Resources.magnifier
        Me.OpenResearchToolStripMenuItem.Name = "OpenResearchToolStripMenuItem"
        Me.OpenResearchToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.OpenResearchToolStripMenuItem.Text = "Recherche öffnen"
        '
        'ManageResearchToolStripMenuItem
        '
        Me.ManageResearchToolStripMenuItem.Image = My.Resources.Resources.magnifier__pencil
        Me.ManageResearchToolStripMenuItem.Name = "ManageResearchToolStripMenuItem"
        Me.ManageResearchToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.ManageResearchToolStripMenuItem.Text = "Recherche verwalten"
        '
        'PatentNumberToolStripMenuItem
        '
        Me.PatentNumberToolStripMenuItem.Image = My.Resources.Resources.patNo
        Me.PatentNumberToolStripMenuItem.Name = "PatentNumberToolStripMenuItem"
        Me.PatentNumberToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.PatentNumberToolStripMenuItem.Text = "Patentnummer"
        '
        'CitationsToolStripMenuItem
        '
        Me.CitationsToolStripMenuItem.Image = My.Resources.Resources.citations
        Me.CitationsToolStripMenuItem.Name = "CitationsToolStripMenuItem"
        Me.CitationsToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.CitationsToolStripMenuItem.Text = "Zitierungen"
        '
        'CleverSearchToolStripMenuItem
        '
        Me.CleverSearchToolStripMenuItem.Image = My.Resources.Resources.sql_join
        Me.CleverSearchToolStripMenuItem.Name = "CleverSearchToolStripMenuItem"
        Me.CleverSearchToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.CleverSearchToolStripMenuItem.Text = "Clever Search"
        '
        'ResultToolStripMenuItem
        '
        Me.ResultToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NextToolStripMenuItem, Me.ToolStripSeparator10, Me.ResultSetToolStripMenuItem, Me.ResultSetSortOrderToolStripMenuItem})
        Me.ResultToolStripMenuItem.Name = "ResultToolStripMenuItem"
        Me.ResultToolStripMenuItem.Size = New System.Drawing.Size(85, 20)
        Me.ResultToolStripMenuItem.Text = "Ergebnisliste"
        '
        'NextToolStripMenuItem
        '
        Me.NextToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Next50ToolStripMenuItem, Me.Next500ToolStripMenuItem, Me.Next5000ToolStripMenuItem, Me.NextCompleteToolStripMenuItem})
        Me.NextToolStripMenuItem.Image = My.Resources.Resources.nextp
        Me.NextToolStripMenuItem.Name = "NextToolStripMenuItem"
        Me.NextToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.NextToolStripMenuItem.Text = "Next"
        '
        'Next50ToolStripMenuItem
        '
        Me.Next50ToolStripMenuItem.Image = My.Resources.Resources.nextp
        Me.Next50ToolStripMenuItem.Name = "Next50ToolStripMenuItem"
        Me.Next50ToolStripMenuItem.Size = New System.Drawing.Size(112, 22)
        Me.Next50ToolStripMenuItem.Text = "+50"
        '
        'Next500ToolStripMenuItem
        '
        Me.Next500ToolStripMenuItem.Image = My.Resources.Resources.nextp
        Me.Next500ToolStripMenuItem.Name = "Next500ToolStripMenuItem"
        Me.Next500ToolStripMenuItem.Size = New System.Drawing.Size(112, 22)
        Me.Next500ToolStripMenuItem.Text = "+ 500"
        '
        'Next5000ToolStripMenuItem
        '
        Me.Next5000ToolStripMenuItem.Image = My.Resources.Resources.nextp
        Me.Next5000ToolStripMenuItem.Name = "Next5000ToolStripMenuItem"
        Me.Next5000ToolStripMenuItem.Size = New System.Drawing.Size(112, 22)
        Me.Next5000ToolStripMenuItem.Text = "+5000"
        '
        'NextCompleteToolStripMenuItem
        '
        Me.NextCompleteToolStripMenuItem.Image = My.Resources.Resources.nextp
        Me.NextCompleteToolStripMenuItem.Name = "NextCompleteToolStripMenuItem"
        Me.NextCompleteToolStripMenuItem.Size = New System.Drawing.Size(112, 22)
        Me.NextCompleteToolStripMenuItem.Text = "+10000"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(198, 6)
        '
        'ResultSetToolStripMenuItem
        '
        Me.ResultSetToolStripMenuItem.Image = My.Resources.Resources.set_2
        Me.ResultSetToolStripMenuItem.Name = "ResultSetToolStripMenuItem"
        Me.ResultSetToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.ResultSetToolStripMenuItem.Text = "Ergebnislisten verwalten"
        '
        'ResultSetSortOrderToolStripMenuItem
        '
        Me.ResultSetSortOrderToolStripMenuItem.Image = My.Resources.Resources.sort
        Me.ResultSetSortOrderToolStripMenuItem.Name = "ResultSetSortOrderToolStripMenuItem"
        Me.ResultSetSortOrderToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.ResultSetSortOrderToolStripMenuItem.Text = "Ergebnisliste sortieren"
        '
        'ExtrasToolStripMenuItem
        '
        Me.ExtrasToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptionsToolStripMenuItem, Me.ToolStripSeparator4, Me.ShowPatentViewToolStripMenuItem, Me.SetToTopToolStripMenuItem, Me.SearchHistoryToolStripMenuItem, Me.ShowHighlightingMenuToolStripMenuItem, Me.StartPageToolStripMenuItem, Me.ApplicantGroupingToolStripMenuItem, Me.ApplicantRelationToolStripMenuItem, Me.ToolStripSeparator7, Me.OpenKeyWordsToolStripMenuItem})
        Me.ExtrasToolStripMenuItem.Name = "ExtrasToolStripMenuItem"
        Me.ExtrasToolStripMenuItem.Size = New System.Drawing.Size(50, 20)
        Me.ExtrasToolStripMenuItem.Text = "Extras"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.Image = My.Resources.Resources.Options
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(206, 22)
        Me.OptionsToolStripMenuItem.Text = "Options"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(203, 6)
        '
        'ShowPatentViewToolStripMenuItem
        '
        Me.ShowPatentViewToolStripMenuItem.Image = My.Resources.Resources.patentView
        Me.ShowPatentViewToolStripMenuItem.Name = "ShowPatentViewToolStripMenuItem"
        Me.ShowPatentViewToolStripMenuItem.Size = New System.Drawing.Size(206, 22)
        Me.ShowPatentViewToolStripMenuItem.Text = "Detailansicht"
        '
        'SetToTopToolStripMenuItem
        '
        Me.SetToTopToolStripMenuItem.Image = My.Resources.Resources.setToTop
        Me.SetToTopToolStripMenuItem.Name = "SetToTopToolStripMenuItem"
        Me.SetToTopToolStripMenuItem.Size = New System.Drawing.Size(206, 22)
        Me.SetToTopToolStripMenuItem.Text = "Repräsentant bestimmen"
        '
        'SearchHistoryToolStripMenuItem
        '
        Me.SearchHistoryToolStripMenuItem.Image = My.Resources.Resources.history
        Me.SearchHistoryToolStripMenuItem.Name = "SearchHistoryToolStripMenuItem"
        Me.SearchHistoryToolStripMenuItem.Size = New System.Drawing.Size(206, 22)
        Me.SearchHistoryToolStripMenuItem.Text = "Historie"
        '
        'ShowHighlightingMenuToolStripMenuItem
        '
        Me.ShowHighlightingMenuToolStripMenuItem.Image = My.Resources.Resources.HL
        Me.ShowHighlightingMenuToolStripMenuItem.Name = "ShowHighlightingMenuToolStripMenuItem"
        Me.ShowHighlightingMenuToolStripMenuItem.Size = New System.Drawing.Size(206, 22)
        Me.ShowHighlightingMenuToolStripMenuItem.Text = "Highlighting bearbeiten"
        '
        'StartPageToolStripMenuItem
        '
        Me.StartPageToolStripMenuItem.Image = My.Resources.Resources.startPage
        Me.StartPageToolStripMenuItem.Name = "StartPageToolStripMenuItem"
        Me.StartPageToolStripMenuItem.Size = New System.Drawing.Size(206, 22)
        Me.StartPageToolStripMenuItem.Text = "Startseite"
        '
        'ApplicantGroupingToolStripMenuItem
        '
        Me.ApplicantGroupingToolStripMenuItem.Image = My.Resources.Resources.appl
        Me.ApplicantGroupingToolStripMenuItem.Name = "ApplicantGroupingToolStripMenuItem"
        Me.ApplicantGroupingToolStripMenuItem.Size = New System.Drawing.Size(206, 22)
        Me.ApplicantGroupingToolStripMenuItem.Text = "Anmeldergruppierung"
        '
        'ApplicantRelationToolStripMenuItem
        '
        Me.ApplicantRelationToolStripMenuItem.Name = "ApplicantRelationToolStripMenuItem"
        Me.ApplicantRelationToolStripMenuItem.Size = New System.Drawing.Size(206, 22)
        Me.ApplicantRelationToolStripMenuItem.Text = "Anmelderbeziehung"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(203, 6)
        '
        'OpenKeyWordsToolStripMenuItem
        '
        Me.OpenKeyWordsToolStripMenuItem.Image = My.Resources.Resources.WordStat
        Me.OpenKeyWordsToolStripMenuItem.Name = "OpenKeyWordsToolStripMenuItem"
        Me.OpenKeyWordsToolStripMenuItem.Size = New System.Drawing.Size(206, 22)
        Me.OpenKeyWordsToolStripMenuItem.Text = "Wortstatistik"
        '
        'AnalyseToolStripMenuItem
        '
        Me.AnalyseToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TopIPCToolStripMenuItem, Me.TopCPCToolStripMenuItem, Me.TopAppToolStripMenuItem, Me.TopAppUserClassToolStripMenuItem, Me.ToolStripSeparator6, Me.GraphicalAnlToolStripMenuItem})
        Me.AnalyseToolStripMenuItem.Name = "AnalyseToolStripMenuItem"
        Me.AnalyseToolStripMenuItem.Size = New System.Drawing.Size(60, 20)
        Me.AnalyseToolStripMenuItem.Text = "Analyse"
        '
        'TopIPCToolStripMenuItem
        '
        Me.TopIPCToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TopIpcToolStripMenuItemAll, Me.TopIpcToolStripMenuItemSelected, Me.TopIpcToolStripMenuItemVisible, Me.TopIpcToolStripMenuItemRead, Me.TopIpcToolStripMenuItemNotRel, Me.TopIpcToolStripMenuItemUnread})
        Me.TopIPCToolStripMenuItem.Image = My.Resources.Resources.tree
        Me.TopIPCToolStripMenuItem.Name = "TopIPCToolStripMenuItem"
        Me.TopIPCToolStripMenuItem.Size = New System.Drawing.Size(267, 22)
        Me.TopIPCToolStripMenuItem.Text = "Top IPC"
        '
        'TopIpcToolStripMenuItemAll
        '
        Me.TopIpcToolStripMenuItemAll.Image = My.Resources.Resources.tree
        Me.TopIpcToolStripMenuItemAll.Name = "TopIpcToolStripMenuItemAll"
        Me.TopIpcToolStripMenuItemAll.Size = New System.Drawing.Size(220, 22)
        Me.TopIpcToolStripMenuItemAll.Text = "Alle gefundenen Ergebnisse"
        '
        'TopIpcToolStripMenuItemSelected
        '
        Me.TopIpcToolStripMenuItemSelected.Image = My.Resources.Resources.tree
        Me.TopIpcToolStripMenuItemSelected.Name = "TopIpcToolStripMenuItemSelected"
        Me.TopIpcToolStripMenuItemSelected.Size = New System.Drawing.Size(220, 22)
        Me.TopIpcToolStripMenuItemSelected.Text = "Ausgewählte Ergebnisse"
        '
        'TopIpcToolStripMenuItemVisible
        '
        Me.TopIpcToolStripMenuItemVisible.Image = My.Resources.Resources.tree
        Me.TopIpcToolStripMenuItemVisible.Name = "TopIpcToolStripMenuItemVisible"
        Me.TopIpcToolStripMenuItemVisible.Size = New System.Drawing.Size(220, 22)
        Me.TopIpcToolStripMenuItemVisible.Text = "Angezeigte Ergebnisse"
        '
        'TopIpcToolStripMenuItemRead
        '
        Me.TopIpcToolStripMenuItemRead.Image = My.Resources.Resources.check
        Me.TopIpcToolStripMenuItemRead.Name = "TopIpcToolStripMenuItemRead"
        Me.TopIpcToolStripMenuItemRead.Size = New System.Drawing.Size(220, 22)
        Me.TopIpcToolStripMenuItemRead.Text = "Gelesene Ergebnisse"
        '
        'TopIpcToolStripMenuItemNotRel
        '
        Me.TopIpcToolStripMenuItemNotRel.Image = My.Resources.Resources.delete
        Me.TopIpcToolStripMenuItemNotRel.Name = "TopIpcToolStripMenuItemNotRel"
        Me.TopIpcToolStripMenuItemNotRel.Size = New System.Drawing.Size(220, 22)
        Me.TopIpcToolStripMenuItemNotRel.Text = "Nicht relevante Ergebnisse"
        '
        'TopIpcToolStripMenuItemUnread
        '
        Me.TopIpcToolStripMenuItemUnread.Image = My.Resources.Resources.delete
        Me.TopIpcToolStripMenuItemUnread.Name = "TopIpcToolStripMenuItemUnread"
        Me.TopIpcToolStripMenuItemUnread.Size = New System.Drawing.Size(220, 22)
        Me.TopIpcToolStripMenuItemUnread.Text = "Ungelesene Ergebnisse"
        '
        'TopCPCToolStripMenuItem
        '
        Me.TopCPCToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TopCPCToolStripMenuItemAll, Me.TopCPCToolStripMenuItemSelected, Me.TopCPCToolStripMenuItemVisible, Me.TopCPCToolStripMenuItemRead, Me.TopCPCToolStripMenuItemNotRel, Me.TopCPCToolStripMenuItemUnread})
        Me.TopCPCToolStripMenuItem.Image = My.Resources.Resources.tree
        Me.TopCPCToolStripMenuItem.Name = "TopCPCToolStripMenuItem"
        Me.TopCPCToolStripMenuItem.Size = New System.Drawing.Size(267, 22)
        Me.TopCPCToolStripMenuItem.Text = "Top CPC"
        '
        'TopCPCToolStripMenuItemAll
        '
        Me.TopCPCToolStripMenuItemAll.Image = My.Resources.Resources.tree
        Me.TopCPCToolStripMenuItemAll.Name = "TopCPCToolStripMenuItemAll"
        Me.TopCPCToolStripMenuItemAll.Size = New System.Drawing.Size(220, 22)
        Me.TopCPCToolStripMenuItemAll.Text = "Alle gefundenen Ergebnisse"
        '
        'TopCPCToolStripMenuItemSelected
        '
        Me.TopCPCToolStripMenuItemSelected.Image = My.Resources.Resources.tree
        Me.TopCPCToolStripMenuItemSelected.Name = "TopCPCToolStripMenuItemSelected"
        Me.TopCPCToolStripMenuItemSelected.Size = New System.Drawing.Size(220, 22)
        Me.TopCPCToolStripMenuItemSelected.Text = "Ausgewählte Ergebnisse"
        '
        'TopCPCToolStripMenuItemVisible
        '
        Me.TopCPCToolStripMenuItemVisible.Image = My.Resources.Resources.tree
        Me.TopCPCToolStripMenuItemVisible.Name = "TopCPCToolStripMenuItemVisible"
        Me.TopCPCToolStripMenuItemVisible.Size = New System.Drawing.Size(220, 22)
        Me.TopCPCToolStripMenuItemVisible.Text = "Angezeigte Ergebnisse"
        '
        'TopCPCToolStripMenuItemRead
        '
        Me.TopCPCToolStripMenuItemRead.Image = My.Resources.Resources.check
        Me.TopCPCToolStripMenuItemRead.Name = "TopCPCToolStripMenuItemRead"
        Me.TopCPCToolStripMenuItemRead.Size = New System.Drawing.Size(220, 22)
        Me.TopCPCToolStripMenuItemRead.Text = "Gelesene Ergebnisse"
        '
        'TopCPCToolStripMenuItemNotRel
        '
        Me.TopCPCToolStripMenuItemNotRel.Image = My.Resources.Resources.delete
        Me.TopCPCToolStripMenuItemNotRel.Name = "TopCPCToolStripMenuItemNotRel"
        Me.TopCPCToolStripMenuItemNotRel.Size = New System.Drawing.Size(220, 22)
        Me.TopCPCToolStripMenuItemNotRel.Text = "Nicht relevante Ergebnisse"
        '
        'TopCPCToolStripMenuItemUnread
        '
        Me.TopCPCToolStripMenuItemUnread.Image = My.Resources.Resources.delete
        Me.TopCPCToolStripMenuItemUnread.Name = "TopCPCToolStripMenuItemUnread"
        Me.TopCPCToolStripMenuItemUnread.Size = New System.Drawing.Size(220, 22)
        Me.TopCPCToolStripMenuItemUnread.Text = "Ungelesene Ergebnisse"
        '
        'TopAppToolStripMenuItem
        '
        Me.TopAppToolStripMenuItem.Image = My.Resources.Resources.listView
        Me.TopAppToolStripMenuItem.Name = "TopAppToolStripMenuItem"
        Me.TopAppToolStripMenuItem.Size = New System.Drawing.Size(267, 22)
        Me.TopAppToolStripMenuItem.Text = "Top Anmelder (autom. Gruppierung)"
        '
        'TopAppUserClassToolStripMenuItem
        '
        Me.TopAppUserClassToolStripMenuItem.Image = My.Resources.Resources.listView
        Me.TopAppUserClassToolStripMenuItem.Name = "TopAppUserClassToolStripMenuItem"
        Me.TopAppUserClassToolStripMenuItem.Size = New System.Drawing.Size(267, 22)
        Me.TopAppUserClassToolStripMenuItem.Text = "Top Anmelder (man. Gruppierung)"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(264, 6)
        '
        'GraphicalAnlToolStripMenuItem
        '
        Me.GraphicalAnlToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GraphicalAnlToolStripMenuItemAll, Me.GraphicalAnlToolStripMenuItemSelected, Me.GraphicalAnlToolStripMenuItemVisible, Me.GraphicalAnlToolStripMenuItemRead, Me.GraphicalAnlToolStripMenuItemNotRel, Me.GraphicalAnlToolStripMenuItemUnread})
        Me.GraphicalAnlToolStripMenuItem.Image = My.Resources.Resources.diagram4
        Me.GraphicalAnlToolStripMenuItem.Name = "GraphicalAnlToolStripMenuItem"
        Me.GraphicalAnlToolStripMenuItem.Size = New System.Drawing.Size(267, 22)
        Me.GraphicalAnlToolStripMenuItem.Text = "Grafische Analyse"
        '
        'GraphicalAnlToolStripMenuItemAll
        '
        Me.GraphicalAnlToolStripMenuItemAll.Image = My.Resources.Resources.listView
        Me.GraphicalAnlToolStripMenuItemAll.Name = "GraphicalAnlToolStripMenuItemAll"
        Me.GraphicalAnlToolStripMenuItemAll.Size = New System.Drawing.Size(220, 22)
        Me.GraphicalAnlToolStripMenuItemAll.Text = "Alle gefundenen Ergebnisse"
        '
        'GraphicalAnlToolStripMenuItemSelected
        '
        Me.GraphicalAnlToolStripMenuItemSelected.Image = My.Resources.Resources.listView
        Me.GraphicalAnlToolStripMenuItemSelected.Name = "GraphicalAnlToolStripMenuItemSelected"
        Me.GraphicalAnlToolStripMenuItemSelected.Size = New System.Drawing.Size(220, 22)
        Me.GraphicalAnlToolStripMenuItemSelected.Text = "Ausgewählte Ergebnisse"
        '
        'GraphicalAnlToolStripMenuItemVisible
        '
        Me.GraphicalAnlToolStripMenuItemVisible.Image = My.Resources.Resources.listView
        Me.GraphicalAnlToolStripMenuItemVisible.Name = "GraphicalAnlToolStripMenuItemVisible"
        Me.GraphicalAnlToolStripMenuItemVisible.Size = New System.Drawing.Size(220, 22)
        Me.GraphicalAnlToolStripMenuItemVisible.Text = "Angezeigte Ergebnisse"
        '
        'GraphicalAnlToolStripMenuItemRead
        '
        Me.GraphicalAnlToolStripMenuItemRead.Name = "GraphicalAnlToolStripMenuItemRead"
        Me.GraphicalAnlToolStripMenuItemRead.Size = New System.Drawing.Size(220, 22)
        Me.GraphicalAnlToolStripMenuItemRead.Text = "Gelesene Ergebnisse"
        '
        'GraphicalAnlToolStripMenuItemNotRel
        '
        Me.GraphicalAnlToolStripMenuItemNotRel.Name = "GraphicalAnlToolStripMenuItemNotRel"
        Me.GraphicalAnlToolStripMenuItemNotRel.Size = New System.Drawing.Size(220, 22)
        Me.GraphicalAnlToolStripMenuItemNotRel.Text = "Nicht relevante Ergebnisse"
        '
        'GraphicalAnlToolStripMenuItemUnread
        '
        Me.GraphicalAnlToolStripMenuItemUnread.Name = "GraphicalAnlToolStripMenuItemUnread"
        Me.GraphicalAnlToolStripMenuItemUnread.Size = New System.Drawing.Size(220, 22)
        Me.GraphicalAnlToolStripMenuItemUnread.Text = "Ungelesene Ergebnisse"
        '
        'AdministrationToolStripMenuItem
        '
        Me.AdministrationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ManageProjectsToolStripMenuItem, Me.ManageProcessesToolStripMenuItem, Me.AssignTasksToolStripMenuItem, Me.ManageWorkFlowToolStripMenuItem, Me.ManageAutosearchToolStripMenuItem})
        Me.AdministrationToolStripMenuItem.Name = "AdministrationToolStripMenuItem"
        Me.AdministrationToolStripMenuItem.Size = New System.Drawing.Size(98, 20)
        Me.AdministrationToolStripMenuItem.Text = "Administration"
        '
        'ManageProjectsToolStripMenuItem
        '
        Me.ManageProjectsToolStripMenuItem.Image = My.Resources.Resources.SimpleFolder
        Me.ManageProjectsToolStripMenuItem.Name = "ManageProjectsToolStripMenuItem"
        Me.ManageProjectsToolStripMenuItem.Size = New System.Drawing.Size(320, 22)
        Me.ManageProjectsToolStripMenuItem.Text = "Organisationseinheiten verwalten"
        '
        'ManageProcessesToolStripMenuItem
        '
        Me.ManageProcessesToolStripMenuItem.Image = My.Resources.Resources.SimpleFolder
        Me.ManageProcessesToolStripMenuItem.Name = "ManageProcessesToolStripMenuItem"
        Me.ManageProcessesToolStripMenuItem.Size = New System.Drawing.Size(320, 22)
        Me.ManageProcessesToolStripMenuItem.Text = "Prozesse verwalten"
        '
        'AssignTasksToolStripMenuItem
        '
        Me.AssignTasksToolStripMenuItem.Image = My.Resources.Resources.SimpleFolder
        Me.AssignTasksToolStripMenuItem.Name = "AssignTasksToolStripMenuItem"
        Me.AssignTasksToolStripMenuItem.Size = New System.Drawing.Size(320, 22)
        Me.AssignTasksToolStripMenuItem.Text = "Aufgaben zuweisen / bearbeiten"
        '
        'ManageWorkFlowToolStripMenuItem
        '
        Me.ManageWorkFlowToolStripMenuItem.Image = My.Resources.Resources.SimpleFolder
        Me.ManageWorkFlowToolStripMenuItem.Name = "ManageWorkFlowToolStripMenuItem"
        Me.ManageWorkFlowToolStripMenuItem.Size = New System.Drawing.Size(320, 22)
        Me.ManageWorkFlowToolStripMenuItem.Text = "Workflow verwalten"
        '
        'ManageAutosearchToolStripMenuItem
        '
        Me.ManageAutosearchToolStripMenuItem.Image = My.Resources.Resources.SimpleFolder
        Me.ManageAutosearchToolStripMenuItem.Name = "ManageAutosearchToolStripMenuItem"
        Me.ManageAutosearchToolStripMenuItem.Size = New System.Drawing.Size(320, 22)
        Me.ManageAutosearchToolStripMenuItem.Text = "Automatische Suchen (Monitorings) verwalten"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Image = My.Resources.Resources.SipStar
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(69, 20)
        Me.AboutToolStripMenuItem.Text = "Über..."
        '
        'HelpDropdownToolStripMenu
        '
        Me.HelpDropdownToolStripMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpToolStripMenuItem, Me.ChangeLogToolStripMenuItem, Me.Check4UpdateToolStripMenuItem})
        Me.HelpDropdownToolStripMenu.Name = "HelpDropdownToolStripMenu"
        Me.HelpDropdownToolStripMenu.Size = New System.Drawing.Size(44, 20)
        Me.HelpDropdownToolStripMenu.Text = "Hilfe"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Image = My.Resources.Resources.Question
        Me.HelpToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(138, 22)
        Me.HelpToolStripMenuItem.Text = "Onlinehilfe"
        '
        'ChangeLogToolStripMenuItem
        '
        Me.ChangeLogToolStripMenuItem.Image = My.Resources.Resources.ChangelogIcon
        Me.ChangeLogToolStripMenuItem.Name = "ChangeLogToolStripMenuItem"
        Me.ChangeLogToolStripMenuItem.Size = New System.Drawing.Size(138, 22)
        Me.ChangeLogToolStripMenuItem.Text = "Change Log"
        '
        'Check4UpdateToolStripMenuItem
        '
        Me.Check4UpdateToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Check4UpdateToolStripMenuItem.Name = "Check4UpdateToolStripMenuItem"
        Me.Check4UpdateToolStripMenuItem.Size = New System.Drawing.Size(138, 22)
        Me.Check4UpdateToolStripMenuItem.Text = "Update..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'AutoLoginToolStripMenuItem
        '
        Me.AutoLoginToolStripMenuItem.Name = "AutoLoginToolStripMenuItem"
        Me.AutoLoginToolStripMenuItem.Size = New System.Drawing.Size(269, 38)
        Me.AutoLoginToolStripMenuItem.Text = "Auto Login"
        Me.AutoLoginToolStripMenuItem.Visible = False
        '
        'LanguageToolStripMenuItem
        '
        Me.LanguageToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LngDEToolStripMenuItem, Me.LngENToolStripMenuItem})
        Me.LanguageToolStripMenuItem.Name = "LanguageToolStripMenuItem"
        Me.LanguageToolStripMenuItem.Size = New System.Drawing.Size(269, 38)
        Me.LanguageToolStripMenuItem.Text = "Sprache"
        Me.LanguageToolStripMenuItem.Visible = False
        '
        'LngDEToolStripMenuItem
        '
        Me.LngDEToolStripMenuItem.Name = "LngDEToolStripMenuItem"
        Me.LngDEToolStripMenuItem.Size = New System.Drawing.Size(117, 22)
        Me.LngDEToolStripMenuItem.Text = "Deutsch"
        '
        'LngENToolStripMenuItem
        '
        Me.LngENToolStripMenuItem.Name = "LngENToolStripMenuItem"
        Me.LngENToolStripMenuItem.Size = New System.Drawing.Size(117, 22)
        Me.LngENToolStripMenuItem.Text = "English"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonOpenResearch, Me.ToolStripSeparator13, Me.ToolStripTextBoxPatentNumber, Me.ToolStripButtonOpenPatentNumber, Me.ToolStripButtonDlgSearchPatentNumber, Me.ToolStripSeparator14, Me.ToolStripButtonCitations, Me.ToolStripButtonSearchHistory, Me.ToolStripSeparator15, Me.ToolStripDropDownButtonSearchMore, Me.ToolStripButtonSearchMoreSwitch, Me.ToolStripSeparator11, Me.ToolStripButtonFilterOnOff, Me.ToolStripDropDownButtonFilter, Me.ToolStripSeparator12, Me.ToolStripDropDownButtonAutoPageEvent, Me.ToolStripButtonAutoPageEventSwitch, Me.ToolStripSeparator2, Me.ToolStripButtonFolderSelectionAndAdministration, Me.ToolStripButtonFolderAssignment, Me.ToolStripSeparator16, Me.ToolStripButtonShowDlgHighlighting, Me.ToolStripButtonApplicantGrouping, Me.ToolStripButtonOpenKeyWords, Me.ToolStripButtonCleverSearch, Me.ToolStripButtonDashBoard, Me.ToolStripButtonZoomUp, Me.ToolStripButtonZoomDown, Me.ToolStripButtonExitImager})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Padding = New System.Windows.Forms.Padding(0)
        Me.ToolStrip1.Size = New System.Drawing.Size(1176, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButtonOpenResearch
        '
        Me.ToolStripButtonOpenResearch.Image = My.Resources.Resources.magnifier
        Me.ToolStripButtonOpenResearch.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonOpenResearch.Name = "ToolStripButtonOpenResearch"
        Me.ToolStripButtonOpenResearch.Size = New System.Drawing.Size(122, 22)
        Me.ToolStripButtonOpenResearch.Text = "Recherche Öffnen"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripTextBoxPatentNumber
        '
        Me.ToolStripTextBoxPatentNumber.AutoSize = False
        Me.ToolStripTextBoxPatentNumber.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ToolStripTextBoxPatentNumber.Name = "ToolStripTextBoxPatentNumber"
        Me.ToolStripTextBoxPatentNumber.Size = New System.Drawing.Size(200, 24)
        Me.ToolStripTextBoxPatentNumber.Text = "Patentnummer"
        '
        'ToolStripButtonOpenPatentNumber
        '
        Me.ToolStripButtonOpenPatentNumber.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonOpenPatentNumber.Image = My.Resources.Resources.ZoomLoupe
        Me.ToolStripButtonOpenPatentNumber.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonOpenPatentNumber.Name = "ToolStripButtonOpenPatentNumber"
        Me.ToolStripButtonOpenPatentNumber.Size = New System.Drawing.Size(23, 22)
        '
        'ToolStripButtonDlgSearchPatentNumber
        '
        Me.ToolStripButtonDlgSearchPatentNumber.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDlgSearchPatentNumber.Image = My.Resources.Resources.patNo
        Me.ToolStripButtonDlgSearchPatentNumber.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonDlgSearchPatentNumber.Name = "ToolStripButtonDlgSearchPatentNumber"
        Me.ToolStripButtonDlgSearchPatentNumber.Size = New System.Drawing.Size(23, 22)
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonCitations
        '
        Me.ToolStripButtonCitations.Image = My.Resources.Resources.citations
        Me.ToolStripButtonCitations.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonCitations.Name = "ToolStripButtonCitations"
        Me.ToolStripButtonCitations.Size = New System.Drawing.Size(75, 22)
        Me.ToolStripButtonCitations.Text = "Zitierung"
        '
        'ToolStripButtonSearchHistory
        '
        Me.ToolStripButtonSearchHistory.Image = My.Resources.Resources.history
        Me.ToolStripButtonSearchHistory.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonSearchHistory.Name = "ToolStripButtonSearchHistory"
        Me.ToolStripButtonSearchHistory.Size = New System.Drawing.Size(65, 22)
        Me.ToolStripButtonSearchHistory.Text = "History"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripDropDownButtonSearchMore
        '
        Me.ToolStripDropDownButtonSearchMore.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonMoreAmount1, Me.ToolStripButtonMoreAmount2, Me.ToolStripButtonMoreAmount3, Me.ToolStripButtonMoreComplete})
        Me.ToolStripDropDownButtonSearchMore.Image = My.Resources.Resources.SortArrowD
        Me.ToolStripDropDownButtonSearchMore.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolStripDropDownButtonSearchMore.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripDropDownButtonSearchMore.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButtonSearchMore.Name = "ToolStripDropDownButtonSearchMore"
        Me.ToolStripDropDownButtonSearchMore.ShowDropDownArrow = False
        Me.ToolStripDropDownButtonSearchMore.Size = New System.Drawing.Size(42, 22)
        Me.ToolStripDropDownButtonSearchMore.Text = "+50"
        Me.ToolStripDropDownButtonSearchMore.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripButtonMoreAmount1
        '
        Me.ToolStripButtonMoreAmount1.Image = My.Resources.Resources.nextp
        Me.ToolStripButtonMoreAmount1.Name = "ToolStripButtonMoreAmount1"
        Me.ToolStripButtonMoreAmount1.Size = New System.Drawing.Size(112, 22)
        Me.ToolStripButtonMoreAmount1.Text = "+50"
        '
        'ToolStripButtonMoreAmount2
        '
        Me.ToolStripButtonMoreAmount2.Image = My.Resources.Resources.nextp
        Me.ToolStripButtonMoreAmount2.Name = "ToolStripButtonMoreAmount2"
        Me.ToolStripButtonMoreAmount2.Size = New System.Drawing.Size(112, 22)
        Me.ToolStripButtonMoreAmount2.Text = "+500"
        '
        'ToolStripButtonMoreAmount3
        '
        Me.ToolStripButtonMoreAmount3.Image = My.Resources.Resources.nextp
        Me.ToolStripButtonMoreAmount3.Name = "ToolStripButtonMoreAmount3"
        Me.ToolStripButtonMoreAmount3.Size = New System.Drawing.Size(112, 22)
        Me.ToolStripButtonMoreAmount3.Text = "+5000"
        '
        'ToolStripButtonMoreComplete
        '
        Me.ToolStripButtonMoreComplete.Image = My.Resources.Resources.nextp
        Me.ToolStripButtonMoreComplete.Name = "ToolStripButtonMoreComplete"
        Me.ToolStripButtonMoreComplete.Size = New System.Drawing.Size(112, 22)
        Me.ToolStripButtonMoreComplete.Text = "+10000"
        '
        'ToolStripButtonSearchMoreSwitch
        '
        Me.ToolStripButtonSearchMoreSwitch.Image = My.Resources.Resources.nextp
        Me.ToolStripButtonSearchMoreSwitch.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonSearchMoreSwitch.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonSearchMoreSwitch.Name = "ToolStripButtonSearchMoreSwitch"
        Me.ToolStripButtonSearchMoreSwitch.Size = New System.Drawing.Size(56, 22)
        Me.ToolStripButtonSearchMoreSwitch.Text = "laden"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonFilterOnOff
        '
        Me.ToolStripButtonFilterOnOff.Image = My.Resources.Resources.Unchecked
        Me.ToolStripButtonFilterOnOff.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonFilterOnOff.Name = "ToolStripButtonFilterOnOff"
        Me.ToolStripButtonFilterOnOff.Size = New System.Drawing.Size(61, 25)
        Me.ToolStripButtonFilterOnOff.Text = "Filter"
        '
        'ToolStripDropDownButtonFilter
        '
        Me.ToolStripDropDownButtonFilter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButtonFilter.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonShowUnRead, Me.ToolStripButtonShowRead, Me.ToolStripButtonShowNotRel})
        Me.ToolStripDropDownButtonFilter.Image = My.Resources.Resources.SortArrowD
        Me.ToolStripDropDownButtonFilter.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripDropDownButtonFilter.Name = "ToolStripDropDownButtonFilter"
        Me.ToolStripDropDownButtonFilter.ShowDropDownArrow = False
        Me.ToolStripDropDownButtonFilter.Size = New System.Drawing.Size(15, 22)
        Me.ToolStripDropDownButtonFilter.Text = "Filter"
        '
        'ToolStripButtonShowUnRead
        '
        Me.ToolStripButtonShowUnRead.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonShowUnRead.Name = "ToolStripButtonShowUnRead"
        Me.ToolStripButtonShowUnRead.Size = New System.Drawing.Size(148, 22)
        Me.ToolStripButtonShowUnRead.Text = "Ungelesen"
        '
        'ToolStripButtonShowRead
        '
        Me.ToolStripButtonShowRead.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonShowRead.Name = "ToolStripButtonShowRead"
        Me.ToolStripButtonShowRead.Size = New System.Drawing.Size(148, 22)
        Me.ToolStripButtonShowRead.Text = "Gelesen"
        '
        'ToolStripButtonShowNotRel
        '
        Me.ToolStripButtonShowNotRel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonShowNotRel.Name = "ToolStripButtonShowNotRel"
        Me.ToolStripButtonShowNotRel.Size = New System.Drawing.Size(148, 22)
        Me.ToolStripButtonShowNotRel.Text = "Nicht relevant"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripDropDownButtonAutoPageEvent
        '
        Me.ToolStripDropDownButtonAutoPageEvent.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemAutoPageTimerInterval1, Me.ToolStripMenuItemAutoPageTimerInterval2, Me.ToolStripMenuItemAutoPageTimerInterval3, Me.ToolStripMenuItemAutoPageTimerInterval4})
        Me.ToolStripDropDownButtonAutoPageEvent.Image = My.Resources.Resources.SortArrowD
        Me.ToolStripDropDownButtonAutoPageEvent.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolStripDropDownButtonAutoPageEvent.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripDropDownButtonAutoPageEvent.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButtonAutoPageEvent.Name = "ToolStripDropDownButtonAutoPageEvent"
        Me.ToolStripDropDownButtonAutoPageEvent.ShowDropDownArrow = False
        Me.ToolStripDropDownButtonAutoPageEvent.Size = New System.Drawing.Size(15, 22)
        Me.ToolStripDropDownButtonAutoPageEvent.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripMenuItemAutoPageTimerInterval1
        '
        Me.ToolStripMenuItemAutoPageTimerInterval1.Name = "ToolStripMenuItemAutoPageTimerInterval1"
        Me.ToolStripMenuItemAutoPageTimerInterval1.Size = New System.Drawing.Size(277, 22)
        Me.ToolStripMenuItemAutoPageTimerInterval1.Text = "Automatisch blättern alle 3 Sekunden"
        '
        'ToolStripMenuItemAutoPageTimerInterval2
        '
        Me.ToolStripMenuItemAutoPageTimerInterval2.Name = "ToolStripMenuItemAutoPageTimerInterval2"
        Me.ToolStripMenuItemAutoPageTimerInterval2.Size = New System.Drawing.Size(277, 22)
        Me.ToolStripMenuItemAutoPageTimerInterval2.Text = "Automatisch blättern alle 5 Sekunden"
        '
        'ToolStripMenuItemAutoPageTimerInterval3
        '
        Me.ToolStripMenuItemAutoPageTimerInterval3.Name = "ToolStripMenuItemAutoPageTimerInterval3"
        Me.ToolStripMenuItemAutoPageTimerInterval3.Size = New System.Drawing.Size(277, 22)
        Me.ToolStripMenuItemAutoPageTimerInterval3.Text = "Automatisch blättern alle 7 Sekunden"
        '
        'ToolStripMenuItemAutoPageTimerInterval4
        '
        Me.ToolStripMenuItemAutoPageTimerInterval4.Name = "ToolStripMenuItemAutoPageTimerInterval4"
        Me.ToolStripMenuItemAutoPageTimerInterval4.Size = New System.Drawing.Size(277, 22)
        Me.ToolStripMenuItemAutoPageTimerInterval4.Text = "Automatisch blättern alle 10 Sekunden"
        '
        'ToolStripButtonAutoPageEventSwitch
        '
        Me.ToolStripButtonAutoPageEventSwitch.Image = My.Resources.Resources.play
        Me.ToolStripButtonAutoPageEventSwitch.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonAutoPageEventSwitch.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonAutoPageEventSwitch.Name = "ToolStripButtonAutoPageEventSwitch"
        Me.ToolStripButtonAutoPageEventSwitch.Size = New System.Drawing.Size(76, 25)
        Me.ToolStripButtonAutoPageEventSwitch.Text = "blättern"
        '
        'ToolStripButtonFolderSelectionAndAdministration
        '
        Me.ToolStripButtonFolderSelectionAndAdministration.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonFolderSelectionAndAdministration.Image = My.Resources.Resources.SimpleFolder
        Me.ToolStripButtonFolderSelectionAndAdministration.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonFolderSelectionAndAdministration.Name = "ToolStripButtonFolderSelectionAndAdministration"
        Me.ToolStripButtonFolderSelectionAndAdministration.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonFolderSelectionAndAdministration.ToolTipText = "Ordner Auswahl / Administration"
        '
        'ToolStripButtonFolderAssignment
        '
        Me.ToolStripButtonFolderAssignment.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonFolderAssignment.Image = My.Resources.Resources.AssignFolder
        Me.ToolStripButtonFolderAssignment.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonFolderAssignment.Name = "ToolStripButtonFolderAssignment"
        Me.ToolStripButtonFolderAssignment.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonFolderAssignment.ToolTipText = "In Ordner zuordnen"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonShowDlgHighlighting
        '
        Me.ToolStripButtonShowDlgHighlighting.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonShowDlgHighlighting.Image = My.Resources.Resources.HL
        Me.ToolStripButtonShowDlgHighlighting.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonShowDlgHighlighting.Name = "ToolStripButtonShowDlgHighlighting"
        Me.ToolStripButtonShowDlgHighlighting.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonShowDlgHighlighting.ToolTipText = "Highlighting bearbeiten"
        '
        'ToolStripButtonApplicantGrouping
        '
        Me.ToolStripButtonApplicantGrouping.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonApplicantGrouping.Image = My.Resources.Resources.appl
        Me.ToolStripButtonApplicantGrouping.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonApplicantGrouping.Name = "ToolStripButtonApplicantGrouping"
        Me.ToolStripButtonApplicantGrouping.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonApplicantGrouping.Text = "Anmeldergruppierung"
        '
        'ToolStripButtonOpenKeyWords
        '
        Me.ToolStripButtonOpenKeyWords.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonOpenKeyWords.Image = My.Resources.Resources.WordStat
        Me.ToolStripButtonOpenKeyWords.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonOpenKeyWords.Name = "ToolStripButtonOpenKeyWords"
        Me.ToolStripButtonOpenKeyWords.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonOpenKeyWords.Text = "Wortstatistik"
        '
        'ToolStripButtonCleverSearch
        '
        Me.ToolStripButtonCleverSearch.Image = My.Resources.Resources.sql_join
        Me.ToolStripButtonCleverSearch.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonCleverSearch.Name = "ToolStripButtonCleverSearch"
        Me.ToolStripButtonCleverSearch.Size = New System.Drawing.Size(98, 22)
        Me.ToolStripButtonCleverSearch.Text = "Clever Search"
        '
        'ToolStripButtonDashBoard
        '
        Me.ToolStripButtonDashBoard.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonDashBoard.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonDashBoard.Name = "ToolStripButtonDashBoard"
        Me.ToolStripButtonDashBoard.Size = New System.Drawing.Size(68, 22)
        Me.ToolStripButtonDashBoard.Text = "Dashboard"
        '
        'ToolStripButtonZoomUp
        '
        Me.ToolStripButtonZoomUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonZoomUp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonZoomUp.Name = "ToolStripButtonZoomUp"
        Me.ToolStripButtonZoomUp.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonZoomUp.Text = "+"
        '
        'ToolStripButtonZoomDown
        '
        Me.ToolStripButtonZoomDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonZoomDown.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonZoomDown.Name = "ToolStripButtonZoomDown"
        Me.ToolStripButtonZoomDown.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonZoomDown.Text = "-"
        '
        'ToolStripButtonExitImager
        '
        Me.ToolStripButtonExitImager.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonExitImager.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonExitImager.Name = "ToolStripButtonExitImager"
        Me.ToolStripButtonExitImager.Size = New System.Drawing.Size(104, 19)
        Me.ToolStripButtonExitImager.Text = "Ansicht schließen"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 6)
        '
        'mainBigImageList
        '
        Me.mainBigImageList.ImageStream = CType(resources.GetObject("mainBigImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.mainBigImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.mainBigImageList.Images.SetKeyName(0, "NoPicture.png")
        '
        'statBar
        '
        Me.statBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStat, Me.lblTarDb, Me.lblResult, Me.lblLoaded, Me.lblShown, Me.lblSelected})
        Me.statBar.Location = New System.Drawing.Point(0, 708)
        Me.statBar.Name = "statBar"
        Me.statBar.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.statBar.Size = New System.Drawing.Size(1176, 22)
        Me.statBar.TabIndex = 7
        '
        'lblStat
        '
        Me.lblStat.AutoSize = False
        Me.lblStat.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.lblStat.GrayPercent = 0
        Me.lblStat.GreenPercent = 0
        Me.lblStat.Name = "lblStat"
        Me.lblStat.RedPercent = 0
        Me.lblStat.Size = New System.Drawing.Size(23, 17)
        Me.lblStat.Text = "Ready"
        Me.lblStat.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTarDb
        '
        Me.lblTarDb.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.lblTarDb.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblTarDb.Name = "lblTarDb"
        Me.lblTarDb.Size = New System.Drawing.Size(4, 17)
        Me.lblTarDb.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblResult
        '
        Me.lblResult.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.lblResult.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblResult.Name = "lblResult"
        Me.lblResult.Size = New System.Drawing.Size(46, 17)
        Me.lblResult.Text = "Result"
        Me.lblResult.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLoaded
        '
        Me.lblLoaded.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.lblLoaded.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLoaded.Name = "lblLoaded"
        Me.lblLoaded.Size = New System.Drawing.Size(52, 17)
        Me.lblLoaded.Text = "Loaded"
        Me.lblLoaded.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblShown
        '
        Me.lblShown.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.lblShown.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblShown.Name = "lblShown"
        Me.lblShown.Size = New System.Drawing.Size(49, 17)
        Me.lblShown.Text = "Shown"
        Me.lblShown.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSelected
        '
        Me.lblSelected.AutoSize = False
        Me.lblSelected.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.lblSelected.Name = "lblSelected"
        Me.lblSelected.Size = New System.Drawing.Size(23, 17)
        Me.lblSelected.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'mainSmallImageList
        '
        Me.mainSmallImageList.ImageStream = CType(resources.GetObject("mainSmallImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.mainSmallImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.mainSmallImageList.Images.SetKeyName(0, "0.tiff")
        Me.mainSmallImageList.Images.SetKeyName(1, "1.tiff")
        Me.mainSmallImageList.Images.SetKeyName(2, "2.tiff")
        Me.mainSmallImageList.Images.SetKeyName(3, "Wait_Cursor.png")
        Me.mainSmallImageList.Images.SetKeyName(4, "UnReadBIG.png")
        Me.mainSmallImageList.Images.SetKeyName(5, "ReadBIG.png")
        Me.mainSmallImageList.Images.SetKeyName(6, "NotRelevantBIG.png")
        '
        'pnlDistanceBar
        '
        Me.pnlDistanceBar.BackColor = System.Drawing.Color.DimGray
        Me.pnlDistanceBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDistanceBar.Location = New System.Drawing.Point(0, 49)
        Me.pnlDistanceBar.Name = "pnlDistanceBar"
        Me.pnlDistanceBar.Size = New System.Drawing.Size(1176, 10)
        Me.pnlDistanceBar.TabIndex = 12
        '
        'ctrlDwnldLst
        '
        Me.ctrlDwnldLst.AllowDrop = True
        Me.ctrlDwnldLst.AllowUserToAddRows = False
        Me.ctrlDwnldLst.AllowUserToDeleteRows = False
        Me.ctrlDwnldLst.AllowUserToResizeRows = False
        Me.ctrlDwnldLst.AutoResizeCols = True
        Me.ctrlDwnldLst.BackgroundColor = System.Drawing.Color.White
        Me.ctrlDwnldLst.BorderColor = System.Drawing.Color.Gray
        Me.ctrlDwnldLst.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ctrlDwnldLst.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable
        Me.ctrlDwnldLst.ColorGradientSelection = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ctrlDwnldLst.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.ctrlDwnldLst.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ctrlDwnldLst.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colRank, Me.colBlank, Me.colReadStat, Me.colDocCmt, Me.colDocNo, Me.colLs, Me.colPdf, Me.colDocLnk, Me.colFiled, Me.colPublished, Me.colGranted, Me.colPrio, Me.colApp, Me.colInv, Me.colAppNo, Me.colFamSgtUsr, Me.colFamSgt, Me.colCitationFrw})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ctrlDwnldLst.DefaultCellStyle = DataGridViewCellStyle2
        Me.ctrlDwnldLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrlDwnldLst.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ctrlDwnldLst.GridColor = System.Drawing.SystemColors.ButtonHighlight
        Me.ctrlDwnldLst.Location = New System.Drawing.Point(0, 0)
        Me.ctrlDwnldLst.Name = "ctrlDwnldLst"
        Me.ctrlDwnldLst.ResizeColumn = -1
        Me.ctrlDwnldLst.RowHeadersVisible = False
        Me.ctrlDwnldLst.RowHeight = 20
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctrlDwnldLst.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.ctrlDwnldLst.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ctrlDwnldLst.ScrollPosition = 0
        Me.ctrlDwnldLst.SelectedKeys = CType(resources.GetObject("ctrlDwnldLst.SelectedKeys"), System.Collections.ArrayList)
        Me.ctrlDwnldLst.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ctrlDwnldLst.ShowCellErrors = False
        Me.ctrlDwnldLst.ShowEditingIcon = False
        Me.ctrlDwnldLst.ShowRowErrors = False
        Me.ctrlDwnldLst.ShowSubText = False
        Me.ctrlDwnldLst.Size = New System.Drawing.Size(1176, 708)
        Me.ctrlDwnldLst.SubTextEndColumn = 8
        Me.ctrlDwnldLst.SubTextHeight = 20
        Me.ctrlDwnldLst.SubTextMultiline = False
        Me.ctrlDwnldLst.SubTextPositionY = 0
        Me.ctrlDwnldLst.SubTextStartColumn = 4
        Me.ctrlDwnldLst.TabIndex = 11
        Me.ctrlDwnldLst.VariantRowMarking = True
        '
        'colRank
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopRight
        Me.colRank.DefaultCellStyle = DataGridViewCellStyle4
        Me.colRank.Name = "colRank"
        Me.colRank.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.colRank.Width = 50
        '
        'colBlank
        '
        Me.colBlank.HeaderText = ""
        Me.colBlank.Name = "colBlank"
        Me.colBlank.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colBlank.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colBlank.Visible = False
        Me.colBlank.Width = 5
        '
        'colReadStat
        '
        Me.colReadStat.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.colReadStat.HeaderText = ""
        Me.colReadStat.Name = "colReadStat"
        Me.colReadStat.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colReadStat.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.colReadStat.Width = 30
        '
        'colDocCmt
        '
        Me.colDocCmt.Cursor = System.Windows.Forms.Cursors.Arrow
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.colDocCmt.DefaultCellStyle = DataGridViewCellStyle5
        Me.colDocCmt.HeaderText = ""
        Me.colDocCmt.Name = "colDocCmt"
        Me.colDocCmt.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colDocCmt.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.colDocCmt.Width = 35
        '
        'colDocNo
        '
        Me.colDocNo.Cursor = System.Windows.Forms.Cursors.Arrow
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.colDocNo.DefaultCellStyle = DataGridViewCellStyle6
        Me.colDocNo.Name = "colDocNo"
        Me.colDocNo.ReadOnlyForeColor = System.Drawing.Color.Gray
        Me.colDocNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.colDocNo.Width = 200
        '
        'colLs
        '
        Me.colLs.Cursor = System.Windows.Forms.Cursors.Arrow
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.colLs.DefaultCellStyle = DataGridViewCellStyle7
        Me.colLs.HeaderText = "LS"
        Me.colLs.Name = "colLs"
        Me.colLs.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colLs.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.colLs.ToolTipText = "Legal Status"
        Me.colLs.Width = 30
        '
        'colPdf
        '
        Me.colPdf.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.colPdf.HeaderText = "PDF"
        Me.colPdf.Name = "colPdf"
        Me.colPdf.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colPdf.Width = 33
        '
        'colDocLnk
        '
        Me.colDocLnk.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.colDocLnk.HeaderText = "Link"
        Me.colDocLnk.Name = "colDocLnk"
        Me.colDocLnk.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colDocLnk.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.colDocLnk.ToolTipText = "Link"
        Me.colDocLnk.Width = 35
        '
        'colFiled
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.colFiled.DefaultCellStyle = DataGridViewCellStyle8
        Me.colFiled.HeaderText = "Error"
        Me.colFiled.Name = "colFiled"
        Me.colFiled.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.colFiled.Width = 140
        '
        'colPublished
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.colPublished.DefaultCellStyle = DataGridViewCellStyle9
        Me.colPublished.HeaderText = "Error"
        Me.colPublished.Name = "colPublished"
        Me.colPublished.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.colPublished.Width = 140
        '
        'colGranted
        '
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.colGranted.DefaultCellStyle = DataGridViewCellStyle10
        Me.colGranted.HeaderText = "Error"
        Me.colGranted.Name = "colGranted"
        Me.colGranted.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.colGranted.Width = 140
        '
        'colPrio
        '
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.colPrio.DefaultCellStyle = DataGridViewCellStyle11
        Me.colPrio.HeaderText = "Error"
        Me.colPrio.Name = "colPrio"
        Me.colPrio.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.colPrio.Width = 140
        '
        'colApp
        '
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.colApp.DefaultCellStyle = DataGridViewCellStyle12
        Me.colApp.Name = "colApp"
        Me.colApp.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.colApp.Width = 150
        '
        'colInv
        '
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.colInv.DefaultCellStyle = DataGridViewCellStyle13
        Me.colInv.Name = "colInv"
        Me.colInv.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.colInv.Width = 150
        '
        'colAppNo
        '
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.colAppNo.DefaultCellStyle = DataGridViewCellStyle14
        Me.colAppNo.HeaderText = "App No"
        Me.colAppNo.Name = "colAppNo"
        Me.colAppNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.colAppNo.Width = 150
        '
        'colFamSgtUsr
        '
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.colFamSgtUsr.DefaultCellStyle = DataGridViewCellStyle15
        Me.colFamSgtUsr.Name = "colFamSgtUsr"
        Me.colFamSgtUsr.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.colFamSgtUsr.Width = 150
        '
        'colFamSgt
        '
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.colFamSgt.DefaultCellStyle = DataGridViewCellStyle16
        Me.colFamSgt.Name = "colFamSgt"
        Me.colFamSgt.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.colFamSgt.Width = 150
        '
        'colCitationFrw
        '
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopRight
        Me.colCitationFrw.DefaultCellStyle = DataGridViewCellStyle17
        Me.colCitationFrw.HeaderText = "Fwd. Citations"
        Me.colCitationFrw.Name = "colCitationFrw"
        Me.colCitationFrw.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.colCitationFrw.Width = 140
        '
        'KopierenToolStripMenuItem
        '
        Me.KopierenToolStripMenuItem.Image = My.Resources.Resources.copy
        Me.KopierenToolStripMenuItem.Name = "KopierenToolStripMenuItem"
        Me.KopierenToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.KopierenToolStripMenuItem.Text = "Alle elemente kopieren "
        '
        'FormMainOverView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1176, 730)
        Me.Controls.Add(Me.ctrlDwnldLst)
        Me.Controls.Add(Me.pnlDistanceBar)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.statBar)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(347, 300)
        Me.Name = "FormMainOverView"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.statBar.ResumeLayout(False)
        Me.statBar.PerformLayout()
        CType(Me.ctrlDwnldLst, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
