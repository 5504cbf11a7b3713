Imports RentaRia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormExcelExport_Old
    Inherits RentaRia.InavBaseForm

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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewRowExt1 As RentaRia.DataGridViewRowExt = New RentaRia.DataGridViewRowExt
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormExcelExport_Old))
        Me.TopPanel = New System.Windows.Forms.TableLayoutPanel
        Me.LabelHintExcelExport = New System.Windows.Forms.Label
        Me.btnHelp = New RentaRia.ButtonExt
        Me.BottomPanel = New System.Windows.Forms.TableLayoutPanel
        Me.btnFamilyView = New RentaRia.ButtonExt
        Me.btnChkAll = New RentaRia.ButtonExt
        Me.btnOk = New RentaRia.ButtonExt
        Me.btnCancel = New RentaRia.ButtonExt
        Me.progBar = New System.Windows.Forms.ProgressBar
        Me.gbExportDetails = New System.Windows.Forms.GroupBox
        Me.BiblioDataPanel = New System.Windows.Forms.TableLayoutPanel
        Me.chkBxTitle = New RentaRia.CheckboxExt
        Me.chkBxPatentFamily = New RentaRia.CheckboxExt
        Me.LabelMax = New RentaRia.LabelExt
        Me.nudMaxFamCnt = New System.Windows.Forms.NumericUpDown
        Me.chkBxAbst = New RentaRia.CheckboxExt
        Me.chkBxLegalStat = New RentaRia.CheckboxExt
        Me.chkBxImg = New RentaRia.CheckboxExt
        Me.chkBxFamLegalStat = New RentaRia.CheckboxExt
        Me.chkBxFiled = New RentaRia.CheckboxExt
        Me.chkBxIPC = New RentaRia.CheckboxExt
        Me.chkCpc = New RentaRia.CheckboxExt
        Me.chkFiledYearNumb = New RentaRia.CheckboxExt
        Me.chkPriorityDate = New RentaRia.CheckboxExt
        Me.chkBxPub = New RentaRia.CheckboxExt
        Me.chkCititation = New RentaRia.CheckboxExt
        Me.chkBxOppDate = New RentaRia.CheckboxExt
        Me.chkPriority = New RentaRia.CheckboxExt
        Me.chkGrant = New RentaRia.CheckboxExt
        Me.chkBxApplicant = New RentaRia.CheckboxExt
        Me.chkBxSgt = New RentaRia.CheckboxExt
        Me.chkBxInventor = New RentaRia.CheckboxExt
        Me.chkBxInternalFamId = New RentaRia.CheckboxExt
        Me.chkPdfLink = New RentaRia.CheckboxExt
        Me.chkBxNoDocLink = New RentaRia.CheckboxExt
        Me.gbCompanyDetails = New System.Windows.Forms.GroupBox
        Me.CompanySpecificPanel = New System.Windows.Forms.TableLayoutPanel
        Me.chkBxCorpAbst = New RentaRia.CheckboxExt
        Me.LabelCommentStatus = New RentaRia.LabelExt
        Me.cboStatCmt = New RentaRia.ComboBoxExt
        Me.LabelAdditionalFields = New RentaRia.LabelExt
        Me.lstAddFlds = New RentaRia.DataGridViewExt
        Me.colChk = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.colAddFldName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.btnLastStatusCommentOfPatentFamily = New System.Windows.Forms.ToolStripMenuItem
        Me.btnLastStatusCommentOfDocument = New System.Windows.Forms.ToolStripMenuItem
        Me.btnHighestStatusCommentOfPatentFamily = New System.Windows.Forms.ToolStripMenuItem
        Me.btnNone = New System.Windows.Forms.ToolStripMenuItem
        Me.TopPanel.SuspendLayout()
        Me.BottomPanel.SuspendLayout()
        Me.gbExportDetails.SuspendLayout()
        Me.BiblioDataPanel.SuspendLayout()
        CType(Me.nudMaxFamCnt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbCompanyDetails.SuspendLayout()
        Me.CompanySpecificPanel.SuspendLayout()
        CType(Me.lstAddFlds, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TopPanel
        '
        Me.TopPanel.ColumnCount = 2
        Me.TopPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 94.0!))
        Me.TopPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.0!))
        Me.TopPanel.Controls.Add(Me.LabelHintExcelExport, 0, 0)
        Me.TopPanel.Controls.Add(Me.btnHelp, 1, 0)
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel.Location = New System.Drawing.Point(10, 0)
        Me.TopPanel.Name = "TopPanel"
        Me.TopPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TopPanel.Size = New System.Drawing.Size(498, 73)
        Me.TopPanel.TabIndex = 38
        '
        'LabelHintExcelExport
        '
        Me.LabelHintExcelExport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelHintExcelExport.Location = New System.Drawing.Point(5, 5)
        Me.LabelHintExcelExport.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelHintExcelExport.Name = "LabelHintExcelExport"
        Me.LabelHintExcelExport.Size = New System.Drawing.Size(458, 63)
        Me.LabelHintExcelExport.TabIndex = 125
        Me.LabelHintExcelExport.Text = "Um ein Excel Dokument zu erzeugen, wählen Sie bitte die Informationen, die hinzug" & _
            "efügt werden sollen."
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.BackColor = System.Drawing.SystemColors.Control
        Me.btnHelp.ForeColor = System.Drawing.Color.Blue
        Me.btnHelp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnHelp.Location = New System.Drawing.Point(471, 3)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.ReadState = 0
        Me.btnHelp.Size = New System.Drawing.Size(24, 19)
        Me.btnHelp.TabIndex = 32
        Me.btnHelp.Text = "?"
        Me.btnHelp.TooltipText = ""
        Me.btnHelp.UseVisualStyleBackColor = False
        '
        'BottomPanel
        '
        Me.BottomPanel.ColumnCount = 3
        Me.BottomPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33!))
        Me.BottomPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33!))
        Me.BottomPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.34!))
        Me.BottomPanel.Controls.Add(Me.btnFamilyView, 1, 0)
        Me.BottomPanel.Controls.Add(Me.btnChkAll, 0, 1)
        Me.BottomPanel.Controls.Add(Me.btnOk, 1, 1)
        Me.BottomPanel.Controls.Add(Me.btnCancel, 2, 1)
        Me.BottomPanel.Controls.Add(Me.progBar, 0, 2)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BottomPanel.Location = New System.Drawing.Point(10, 653)
        Me.BottomPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.BottomPanel.Name = "BottomPanel"
        Me.BottomPanel.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.BottomPanel.RowCount = 3
        Me.BottomPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me.BottomPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me.BottomPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.BottomPanel.Size = New System.Drawing.Size(498, 100)
        Me.BottomPanel.TabIndex = 29
        '
        'btnFamilyView
        '
        Me.btnFamilyView.BackColor = System.Drawing.SystemColors.Control
        Me.BottomPanel.SetColumnSpan(Me.btnFamilyView, 2)
        Me.btnFamilyView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnFamilyView.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnFamilyView.Location = New System.Drawing.Point(172, 5)
        Me.btnFamilyView.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.btnFamilyView.Name = "btnFamilyView"
        Me.btnFamilyView.ReadState = 0
        Me.btnFamilyView.Size = New System.Drawing.Size(313, 19)
        Me.btnFamilyView.TabIndex = 28
        Me.btnFamilyView.Text = "Familienmitglieder auswählen"
        Me.btnFamilyView.TooltipText = ""
        Me.btnFamilyView.UseVisualStyleBackColor = False
        '
        'btnChkAll
        '
        Me.btnChkAll.BackColor = System.Drawing.SystemColors.Control
        Me.btnChkAll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnChkAll.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnChkAll.Location = New System.Drawing.Point(13, 36)
        Me.btnChkAll.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.btnChkAll.Name = "btnChkAll"
        Me.btnChkAll.ReadState = 0
        Me.btnChkAll.Size = New System.Drawing.Size(153, 19)
        Me.btnChkAll.TabIndex = 27
        Me.btnChkAll.Text = "Alle abwählen"
        Me.btnChkAll.TooltipText = ""
        Me.btnChkAll.UseVisualStyleBackColor = False
        '
        'btnOk
        '
        Me.btnOk.AutoSize = True
        Me.btnOk.BackColor = System.Drawing.SystemColors.Control
        Me.btnOk.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOk.Location = New System.Drawing.Point(172, 36)
        Me.btnOk.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.ReadState = 0
        Me.btnOk.Size = New System.Drawing.Size(153, 19)
        Me.btnOk.TabIndex = 30
        Me.btnOk.Text = "OK"
        Me.btnOk.TooltipText = ""
        Me.btnOk.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(331, 36)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.ReadState = 0
        Me.btnCancel.Size = New System.Drawing.Size(154, 19)
        Me.btnCancel.TabIndex = 31
        Me.btnCancel.Text = "Abbrechen"
        Me.btnCancel.TooltipText = ""
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'progBar
        '
        Me.BottomPanel.SetColumnSpan(Me.progBar, 3)
        Me.progBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.progBar.Location = New System.Drawing.Point(13, 70)
        Me.progBar.Name = "progBar"
        Me.progBar.Size = New System.Drawing.Size(472, 22)
        Me.progBar.TabIndex = 99
        '
        'gbExportDetails
        '
        Me.gbExportDetails.Controls.Add(Me.BiblioDataPanel)
        Me.gbExportDetails.Dock = System.Windows.Forms.DockStyle.Top
        Me.gbExportDetails.Location = New System.Drawing.Point(10, 73)
        Me.gbExportDetails.Name = "gbExportDetails"
        Me.gbExportDetails.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.gbExportDetails.Size = New System.Drawing.Size(498, 355)
        Me.gbExportDetails.TabIndex = 112
        Me.gbExportDetails.TabStop = False
        Me.gbExportDetails.Text = "Bibliographische Daten"
        '
        'BiblioDataPanel
        '
        Me.BiblioDataPanel.ColumnCount = 4
        Me.BiblioDataPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 45.0!))
        Me.BiblioDataPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.BiblioDataPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 13.0!))
        Me.BiblioDataPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.BiblioDataPanel.Controls.Add(Me.chkBxTitle, 0, 0)
        Me.BiblioDataPanel.Controls.Add(Me.chkBxPatentFamily, 1, 0)
        Me.BiblioDataPanel.Controls.Add(Me.LabelMax, 2, 0)
        Me.BiblioDataPanel.Controls.Add(Me.nudMaxFamCnt, 3, 0)
        Me.BiblioDataPanel.Controls.Add(Me.chkBxAbst, 0, 1)
        Me.BiblioDataPanel.Controls.Add(Me.chkBxLegalStat, 1, 1)
        Me.BiblioDataPanel.Controls.Add(Me.chkBxImg, 0, 2)
        Me.BiblioDataPanel.Controls.Add(Me.chkBxFamLegalStat, 1, 2)
        Me.BiblioDataPanel.Controls.Add(Me.chkBxFiled, 0, 3)
        Me.BiblioDataPanel.Controls.Add(Me.chkBxIPC, 1, 3)
        Me.BiblioDataPanel.Controls.Add(Me.chkCpc, 2, 3)
        Me.BiblioDataPanel.Controls.Add(Me.chkFiledYearNumb, 0, 4)
        Me.BiblioDataPanel.Controls.Add(Me.chkPriorityDate, 1, 4)
        Me.BiblioDataPanel.Controls.Add(Me.chkBxPub, 0, 5)
        Me.BiblioDataPanel.Controls.Add(Me.chkCititation, 1, 5)
        Me.BiblioDataPanel.Controls.Add(Me.chkBxOppDate, 0, 6)
        Me.BiblioDataPanel.Controls.Add(Me.chkPriority, 1, 6)
        Me.BiblioDataPanel.Controls.Add(Me.chkGrant, 0, 7)
        Me.BiblioDataPanel.Controls.Add(Me.chkBxApplicant, 0, 8)
        Me.BiblioDataPanel.Controls.Add(Me.chkBxSgt, 1, 8)
        Me.BiblioDataPanel.Controls.Add(Me.chkBxInventor, 0, 9)
        Me.BiblioDataPanel.Controls.Add(Me.chkBxInternalFamId, 1, 9)
        Me.BiblioDataPanel.Controls.Add(Me.chkPdfLink, 0, 10)
        Me.BiblioDataPanel.Controls.Add(Me.chkBxNoDocLink, 1, 10)
        Me.BiblioDataPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BiblioDataPanel.Location = New System.Drawing.Point(10, 19)
        Me.BiblioDataPanel.Name = "BiblioDataPanel"
        Me.BiblioDataPanel.RowCount = 11
        Me.BiblioDataPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 9.0!))
        Me.BiblioDataPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 9.0!))
        Me.BiblioDataPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 9.0!))
        Me.BiblioDataPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 9.0!))
        Me.BiblioDataPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 9.0!))
        Me.BiblioDataPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 9.0!))
        Me.BiblioDataPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 9.0!))
        Me.BiblioDataPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 9.0!))
        Me.BiblioDataPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 9.0!))
        Me.BiblioDataPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 9.0!))
        Me.BiblioDataPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.BiblioDataPanel.Size = New System.Drawing.Size(478, 331)
        Me.BiblioDataPanel.TabIndex = 47
        '
        'chkBxTitle
        '
        Me.chkBxTitle.AutoSize = True
        Me.chkBxTitle.Checked = True
        Me.chkBxTitle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBxTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkBxTitle.Location = New System.Drawing.Point(3, 3)
        Me.chkBxTitle.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.chkBxTitle.Name = "chkBxTitle"
        Me.chkBxTitle.Size = New System.Drawing.Size(212, 26)
        Me.chkBxTitle.TabIndex = 1
        Me.chkBxTitle.Text = "Titel"
        Me.chkBxTitle.UseVisualStyleBackColor = True
        '
        'chkBxPatentFamily
        '
        Me.chkBxPatentFamily.AutoSize = True
        Me.chkBxPatentFamily.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkBxPatentFamily.Location = New System.Drawing.Point(218, 3)
        Me.chkBxPatentFamily.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.chkBxPatentFamily.Name = "chkBxPatentFamily"
        Me.chkBxPatentFamily.Size = New System.Drawing.Size(140, 26)
        Me.chkBxPatentFamily.TabIndex = 12
        Me.chkBxPatentFamily.Text = "Patentfamilie"
        Me.chkBxPatentFamily.UseVisualStyleBackColor = True
        '
        'LabelMax
        '
        Me.LabelMax.AutoSize = True
        Me.LabelMax.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelMax.Location = New System.Drawing.Point(361, 3)
        Me.LabelMax.Margin = New System.Windows.Forms.Padding(3)
        Me.LabelMax.Name = "LabelMax"
        Me.LabelMax.Size = New System.Drawing.Size(56, 13)
        Me.LabelMax.TabIndex = 46
        Me.LabelMax.Text = "m..."
        '
        'nudMaxFamCnt
        '
        Me.nudMaxFamCnt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nudMaxFamCnt.Enabled = False
        Me.nudMaxFamCnt.Location = New System.Drawing.Point(420, 0)
        Me.nudMaxFamCnt.Margin = New System.Windows.Forms.Padding(0)
        Me.nudMaxFamCnt.Maximum = New Decimal(New Integer() {65000, 0, 0, 0})
        Me.nudMaxFamCnt.Name = "nudMaxFamCnt"
        Me.nudMaxFamCnt.Size = New System.Drawing.Size(58, 21)
        Me.nudMaxFamCnt.TabIndex = 13
        Me.nudMaxFamCnt.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'chkBxAbst
        '
        Me.chkBxAbst.AutoSize = True
        Me.chkBxAbst.Checked = True
        Me.chkBxAbst.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBxAbst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkBxAbst.Location = New System.Drawing.Point(3, 32)
        Me.chkBxAbst.Name = "chkBxAbst"
        Me.chkBxAbst.Size = New System.Drawing.Size(209, 23)
        Me.chkBxAbst.TabIndex = 2
        Me.chkBxAbst.Text = "Zusammenfass..."
        Me.chkBxAbst.UseVisualStyleBackColor = True
        '
        'chkBxLegalStat
        '
        Me.chkBxLegalStat.AutoSize = True
        Me.BiblioDataPanel.SetColumnSpan(Me.chkBxLegalStat, 3)
        Me.chkBxLegalStat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkBxLegalStat.Location = New System.Drawing.Point(218, 32)
        Me.chkBxLegalStat.Name = "chkBxLegalStat"
        Me.chkBxLegalStat.Size = New System.Drawing.Size(257, 23)
        Me.chkBxLegalStat.TabIndex = 14
        Me.chkBxLegalStat.Text = "vereinfachter Rechtsstand"
        Me.chkBxLegalStat.UseVisualStyleBackColor = True
        '
        'chkBxImg
        '
        Me.chkBxImg.AutoSize = True
        Me.chkBxImg.Checked = True
        Me.chkBxImg.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBxImg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkBxImg.Location = New System.Drawing.Point(3, 61)
        Me.chkBxImg.Name = "chkBxImg"
        Me.chkBxImg.Size = New System.Drawing.Size(209, 23)
        Me.chkBxImg.TabIndex = 3
        Me.chkBxImg.Text = "Bild"
        Me.chkBxImg.UseVisualStyleBackColor = True
        '
        'chkBxFamLegalStat
        '
        Me.chkBxFamLegalStat.AutoSize = True
        Me.BiblioDataPanel.SetColumnSpan(Me.chkBxFamLegalStat, 3)
        Me.chkBxFamLegalStat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkBxFamLegalStat.Enabled = False
        Me.chkBxFamLegalStat.Location = New System.Drawing.Point(218, 61)
        Me.chkBxFamLegalStat.Name = "chkBxFamLegalStat"
        Me.chkBxFamLegalStat.Size = New System.Drawing.Size(257, 23)
        Me.chkBxFamLegalStat.TabIndex = 15
        Me.chkBxFamLegalStat.Text = "Rechtsstand der Patentfam..."
        Me.chkBxFamLegalStat.UseVisualStyleBackColor = True
        '
        'chkBxFiled
        '
        Me.chkBxFiled.AutoSize = True
        Me.chkBxFiled.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkBxFiled.Location = New System.Drawing.Point(3, 90)
        Me.chkBxFiled.Name = "chkBxFiled"
        Me.chkBxFiled.Size = New System.Drawing.Size(209, 23)
        Me.chkBxFiled.TabIndex = 4
        Me.chkBxFiled.Text = "Anmeldedatum"
        Me.chkBxFiled.UseVisualStyleBackColor = True
        '
        'chkBxIPC
        '
        Me.chkBxIPC.AutoSize = True
        Me.chkBxIPC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkBxIPC.Location = New System.Drawing.Point(218, 90)
        Me.chkBxIPC.Name = "chkBxIPC"
        Me.chkBxIPC.Size = New System.Drawing.Size(137, 23)
        Me.chkBxIPC.TabIndex = 16
        Me.chkBxIPC.Text = "IPC"
        Me.chkBxIPC.UseVisualStyleBackColor = True
        '
        'chkCpc
        '
        Me.chkCpc.AutoSize = True
        Me.BiblioDataPanel.SetColumnSpan(Me.chkCpc, 2)
        Me.chkCpc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkCpc.Location = New System.Drawing.Point(361, 90)
        Me.chkCpc.Name = "chkCpc"
        Me.chkCpc.Size = New System.Drawing.Size(114, 23)
        Me.chkCpc.TabIndex = 17
        Me.chkCpc.Text = "CPC"
        Me.chkCpc.UseVisualStyleBackColor = True
        '
        'chkFiledYearNumb
        '
        Me.chkFiledYearNumb.AutoSize = True
        Me.chkFiledYearNumb.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkFiledYearNumb.Location = New System.Drawing.Point(3, 119)
        Me.chkFiledYearNumb.Name = "chkFiledYearNumb"
        Me.chkFiledYearNumb.Size = New System.Drawing.Size(209, 23)
        Me.chkFiledYearNumb.TabIndex = 5
        Me.chkFiledYearNumb.Text = "Anmeldejahr/N..."
        Me.chkFiledYearNumb.UseVisualStyleBackColor = True
        '
        'chkPriorityDate
        '
        Me.chkPriorityDate.AutoSize = True
        Me.BiblioDataPanel.SetColumnSpan(Me.chkPriorityDate, 3)
        Me.chkPriorityDate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkPriorityDate.Location = New System.Drawing.Point(218, 119)
        Me.chkPriorityDate.Name = "chkPriorityDate"
        Me.chkPriorityDate.Size = New System.Drawing.Size(257, 23)
        Me.chkPriorityDate.TabIndex = 18
        Me.chkPriorityDate.Text = "Prioritätsdatum"
        Me.chkPriorityDate.UseVisualStyleBackColor = True
        '
        'chkBxPub
        '
        Me.chkBxPub.AutoSize = True
        Me.chkBxPub.Checked = True
        Me.chkBxPub.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBxPub.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkBxPub.Location = New System.Drawing.Point(3, 148)
        Me.chkBxPub.Name = "chkBxPub"
        Me.chkBxPub.Size = New System.Drawing.Size(209, 23)
        Me.chkBxPub.TabIndex = 6
        Me.chkBxPub.Text = "Veröffentlichun..."
        Me.chkBxPub.UseVisualStyleBackColor = True
        '
        'chkCititation
        '
        Me.chkCititation.AutoSize = True
        Me.BiblioDataPanel.SetColumnSpan(Me.chkCititation, 3)
        Me.chkCititation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkCititation.Location = New System.Drawing.Point(218, 148)
        Me.chkCititation.Name = "chkCititation"
        Me.chkCititation.Size = New System.Drawing.Size(257, 23)
        Me.chkCititation.TabIndex = 19
        Me.chkCititation.Text = "Zitierungen"
        Me.chkCititation.UseVisualStyleBackColor = True
        '
        'chkBxOppDate
        '
        Me.chkBxOppDate.AutoSize = True
        Me.chkBxOppDate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkBxOppDate.Location = New System.Drawing.Point(3, 177)
        Me.chkBxOppDate.Name = "chkBxOppDate"
        Me.chkBxOppDate.Size = New System.Drawing.Size(209, 23)
        Me.chkBxOppDate.TabIndex = 7
        Me.chkBxOppDate.Text = "Einspruchsdatum"
        Me.chkBxOppDate.UseVisualStyleBackColor = True
        '
        'chkPriority
        '
        Me.chkPriority.AutoSize = True
        Me.BiblioDataPanel.SetColumnSpan(Me.chkPriority, 3)
        Me.chkPriority.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkPriority.Location = New System.Drawing.Point(218, 177)
        Me.chkPriority.Name = "chkPriority"
        Me.chkPriority.Size = New System.Drawing.Size(257, 23)
        Me.chkPriority.TabIndex = 20
        Me.chkPriority.Text = "Priorität"
        Me.chkPriority.UseVisualStyleBackColor = True
        '
        'chkGrant
        '
        Me.chkGrant.AutoSize = True
        Me.chkGrant.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkGrant.Location = New System.Drawing.Point(3, 206)
        Me.chkGrant.Name = "chkGrant"
        Me.chkGrant.Size = New System.Drawing.Size(209, 23)
        Me.chkGrant.TabIndex = 8
        Me.chkGrant.Text = "Erteilungsdatum"
        Me.chkGrant.UseVisualStyleBackColor = True
        '
        'chkBxApplicant
        '
        Me.chkBxApplicant.AutoSize = True
        Me.chkBxApplicant.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkBxApplicant.Location = New System.Drawing.Point(3, 235)
        Me.chkBxApplicant.Name = "chkBxApplicant"
        Me.chkBxApplicant.Size = New System.Drawing.Size(209, 23)
        Me.chkBxApplicant.TabIndex = 9
        Me.chkBxApplicant.Text = "Anmelder"
        Me.chkBxApplicant.UseVisualStyleBackColor = True
        '
        'chkBxSgt
        '
        Me.chkBxSgt.AutoSize = True
        Me.BiblioDataPanel.SetColumnSpan(Me.chkBxSgt, 3)
        Me.chkBxSgt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkBxSgt.Location = New System.Drawing.Point(218, 235)
        Me.chkBxSgt.Name = "chkBxSgt"
        Me.chkBxSgt.Size = New System.Drawing.Size(257, 23)
        Me.chkBxSgt.TabIndex = 21
        Me.chkBxSgt.Text = "Patent beinhaltende Ordner"
        Me.chkBxSgt.UseVisualStyleBackColor = True
        '
        'chkBxInventor
        '
        Me.chkBxInventor.AutoSize = True
        Me.chkBxInventor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkBxInventor.Location = New System.Drawing.Point(3, 264)
        Me.chkBxInventor.Name = "chkBxInventor"
        Me.chkBxInventor.Size = New System.Drawing.Size(209, 23)
        Me.chkBxInventor.TabIndex = 10
        Me.chkBxInventor.Text = "Erfinder"
        Me.chkBxInventor.UseVisualStyleBackColor = True
        '
        'chkBxInternalFamId
        '
        Me.chkBxInternalFamId.AutoSize = True
        Me.BiblioDataPanel.SetColumnSpan(Me.chkBxInternalFamId, 3)
        Me.chkBxInternalFamId.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkBxInternalFamId.Location = New System.Drawing.Point(218, 264)
        Me.chkBxInternalFamId.Name = "chkBxInternalFamId"
        Me.chkBxInternalFamId.Size = New System.Drawing.Size(257, 23)
        Me.chkBxInternalFamId.TabIndex = 22
        Me.chkBxInternalFamId.Text = "interne Familien-ID"
        Me.chkBxInternalFamId.UseVisualStyleBackColor = True
        '
        'chkPdfLink
        '
        Me.chkPdfLink.AutoSize = True
        Me.chkPdfLink.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkPdfLink.Location = New System.Drawing.Point(3, 293)
        Me.chkPdfLink.Name = "chkPdfLink"
        Me.chkPdfLink.Size = New System.Drawing.Size(209, 35)
        Me.chkPdfLink.TabIndex = 11
        Me.chkPdfLink.Text = "PDF-Downloadlink"
        Me.chkPdfLink.UseVisualStyleBackColor = True
        '
        'chkBxNoDocLink
        '
        Me.chkBxNoDocLink.AutoSize = True
        Me.BiblioDataPanel.SetColumnSpan(Me.chkBxNoDocLink, 3)
        Me.chkBxNoDocLink.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkBxNoDocLink.Location = New System.Drawing.Point(218, 293)
        Me.chkBxNoDocLink.Name = "chkBxNoDocLink"
        Me.chkBxNoDocLink.Size = New System.Drawing.Size(257, 35)
        Me.chkBxNoDocLink.TabIndex = 23
        Me.chkBxNoDocLink.Text = "Keinen Link exportieren"
        Me.chkBxNoDocLink.UseVisualStyleBackColor = True
        '
        'gbCompanyDetails
        '
        Me.gbCompanyDetails.Controls.Add(Me.CompanySpecificPanel)
        Me.gbCompanyDetails.Dock = System.Windows.Forms.DockStyle.Top
        Me.gbCompanyDetails.Location = New System.Drawing.Point(10, 428)
        Me.gbCompanyDetails.Name = "gbCompanyDetails"
        Me.gbCompanyDetails.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.gbCompanyDetails.Size = New System.Drawing.Size(498, 225)
        Me.gbCompanyDetails.TabIndex = 113
        Me.gbCompanyDetails.TabStop = False
        Me.gbCompanyDetails.Text = "Firmenspezifische Daten"
        '
        'CompanySpecificPanel
        '
        Me.CompanySpecificPanel.ColumnCount = 2
        Me.CompanySpecificPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me.CompanySpecificPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 65.0!))
        Me.CompanySpecificPanel.Controls.Add(Me.chkBxCorpAbst, 0, 0)
        Me.CompanySpecificPanel.Controls.Add(Me.LabelCommentStatus, 0, 1)
        Me.CompanySpecificPanel.Controls.Add(Me.cboStatCmt, 1, 1)
        Me.CompanySpecificPanel.Controls.Add(Me.LabelAdditionalFields, 0, 2)
        Me.CompanySpecificPanel.Controls.Add(Me.lstAddFlds, 0, 3)
        Me.CompanySpecificPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CompanySpecificPanel.Location = New System.Drawing.Point(10, 19)
        Me.CompanySpecificPanel.Name = "CompanySpecificPanel"
        Me.CompanySpecificPanel.RowCount = 4
        Me.CompanySpecificPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 17.0!))
        Me.CompanySpecificPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 17.0!))
        Me.CompanySpecificPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 14.0!))
        Me.CompanySpecificPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 52.0!))
        Me.CompanySpecificPanel.Size = New System.Drawing.Size(478, 201)
        Me.CompanySpecificPanel.TabIndex = 112
        '
        'chkBxCorpAbst
        '
        Me.chkBxCorpAbst.AutoSize = True
        Me.chkBxCorpAbst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkBxCorpAbst.Location = New System.Drawing.Point(3, 0)
        Me.chkBxCorpAbst.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.chkBxCorpAbst.Name = "chkBxCorpAbst"
        Me.chkBxCorpAbst.Size = New System.Drawing.Size(161, 34)
        Me.chkBxCorpAbst.TabIndex = 24
        Me.chkBxCorpAbst.Text = "Firmenabstract"
        Me.chkBxCorpAbst.UseVisualStyleBackColor = True
        '
        'LabelCommentStatus
        '
        Me.LabelCommentStatus.AutoSize = True
        Me.LabelCommentStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelCommentStatus.Location = New System.Drawing.Point(3, 40)
        Me.LabelCommentStatus.Margin = New System.Windows.Forms.Padding(3, 6, 3, 6)
        Me.LabelCommentStatus.Name = "LabelCommentStatus"
        Me.LabelCommentStatus.Size = New System.Drawing.Size(161, 13)
        Me.LabelCommentStatus.TabIndex = 111
        Me.LabelCommentStatus.Text = "Kommentar Status"
        '
        'cboStatCmt
        '
        Me.cboStatCmt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboStatCmt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStatCmt.Location = New System.Drawing.Point(170, 37)
        Me.cboStatCmt.MinimumSize = New System.Drawing.Size(23, 0)
        Me.cboStatCmt.Name = "cboStatCmt"
        Me.cboStatCmt.SelectedKey = -1
        Me.cboStatCmt.Size = New System.Drawing.Size(305, 21)
        Me.cboStatCmt.TabIndex = 25
        '
        'LabelAdditionalFields
        '
        Me.LabelAdditionalFields.AutoSize = True
        Me.CompanySpecificPanel.SetColumnSpan(Me.LabelAdditionalFields, 2)
        Me.LabelAdditionalFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelAdditionalFields.Location = New System.Drawing.Point(3, 68)
        Me.LabelAdditionalFields.Name = "LabelAdditionalFields"
        Me.LabelAdditionalFields.Size = New System.Drawing.Size(472, 13)
        Me.LabelAdditionalFields.TabIndex = 100
        Me.LabelAdditionalFields.Text = "Zusätzliche Felder:"
        '
        'lstAddFlds
        '
        Me.lstAddFlds.AllowUserToAddRows = False
        Me.lstAddFlds.AllowUserToDeleteRows = False
        Me.lstAddFlds.AllowUserToResizeRows = False
        Me.lstAddFlds.BackgroundColor = System.Drawing.Color.White
        Me.lstAddFlds.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstAddFlds.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.lstAddFlds.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colChk, Me.colAddFldName})
        Me.CompanySpecificPanel.SetColumnSpan(Me.lstAddFlds, 2)
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.lstAddFlds.DefaultCellStyle = DataGridViewCellStyle1
        Me.lstAddFlds.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstAddFlds.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.lstAddFlds.GridColor = System.Drawing.Color.White
        Me.lstAddFlds.Location = New System.Drawing.Point(3, 99)
        Me.lstAddFlds.MultiSelect = False
        Me.lstAddFlds.Name = "lstAddFlds"
        Me.lstAddFlds.RowHeadersVisible = False
        DataGridViewRowExt1.Height = 28
        DataGridViewRowExt1.Key = CType(-1, Long)
        DataGridViewRowExt1.UniqueKey = Nothing
        Me.lstAddFlds.RowTemplate = DataGridViewRowExt1
        Me.lstAddFlds.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.lstAddFlds.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.lstAddFlds.Size = New System.Drawing.Size(472, 99)
        Me.lstAddFlds.TabIndex = 26
        Me.lstAddFlds.TabStop = False
        '
        'colChk
        '
        Me.colChk.HeaderText = ""
        Me.colChk.Name = "colChk"
        Me.colChk.Width = 50
        '
        'colAddFldName
        '
        Me.colAddFldName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colAddFldName.Name = "colAddFldName"
        Me.colAddFldName.ReadOnly = True
        '
        'btnLastStatusCommentOfPatentFamily
        '
        Me.btnLastStatusCommentOfPatentFamily.Name = "btnLastStatusCommentOfPatentFamily"
        Me.btnLastStatusCommentOfPatentFamily.Size = New System.Drawing.Size(120, 22)
        Me.btnLastStatusCommentOfPatentFamily.Text = "Letzter Status-Kommentar aus Patentfamilie"
        '
        'btnLastStatusCommentOfDocument
        '
        Me.btnLastStatusCommentOfDocument.Name = "btnLastStatusCommentOfDocument"
        Me.btnLastStatusCommentOfDocument.Size = New System.Drawing.Size(120, 22)
        Me.btnLastStatusCommentOfDocument.Text = "Letzter Status-Kommentar aus Dokument"
        '
        'btnHighestStatusCommentOfPatentFamily
        '
        Me.btnHighestStatusCommentOfPatentFamily.Name = "btnHighestStatusCommentOfPatentFamily"
        Me.btnHighestStatusCommentOfPatentFamily.Size = New System.Drawing.Size(120, 22)
        Me.btnHighestStatusCommentOfPatentFamily.Text = "Höchster Status-Kommentar aus Patentfamilie"
        '
        'btnNone
        '
        Me.btnNone.Name = "btnNone"
        Me.btnNone.Size = New System.Drawing.Size(120, 22)
        Me.btnNone.Text = "<kein>"
        '
        'FormExcelExport_Old
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(518, 773)
        Me.Controls.Add(Me.BottomPanel)
        Me.Controls.Add(Me.gbCompanyDetails)
        Me.Controls.Add(Me.gbExportDetails)
        Me.Controls.Add(Me.TopPanel)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(900, 1200)
        Me.MinimumSize = New System.Drawing.Size(400, 800)
        Me.Name = "FormExcelExport_Old"
        Me.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.Text = "Excel Export"
        Me.TopPanel.ResumeLayout(False)
        Me.BottomPanel.ResumeLayout(False)
        Me.BottomPanel.PerformLayout()
        Me.gbExportDetails.ResumeLayout(False)
        Me.BiblioDataPanel.ResumeLayout(False)
        Me.BiblioDataPanel.PerformLayout()
        CType(Me.nudMaxFamCnt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbCompanyDetails.ResumeLayout(False)
        Me.CompanySpecificPanel.ResumeLayout(False)
        Me.CompanySpecificPanel.PerformLayout()
        CType(Me.lstAddFlds, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOk As RentaRia.ButtonExt
    Friend WithEvents btnCancel As RentaRia.ButtonExt
    Friend WithEvents chkBxImg As RentaRia.CheckboxExt
    Friend WithEvents chkBxTitle As RentaRia.CheckboxExt
    Friend WithEvents chkBxAbst As RentaRia.CheckboxExt
    Friend WithEvents chkBxFiled As RentaRia.CheckboxExt
    Friend WithEvents chkBxApplicant As RentaRia.CheckboxExt
    Friend WithEvents chkBxInventor As RentaRia.CheckboxExt
    Friend WithEvents btnChkAll As RentaRia.ButtonExt
    Friend WithEvents chkBxCorpAbst As RentaRia.CheckboxExt
    Friend WithEvents lstAddFlds As RentaRia.DataGridViewExt
    Friend WithEvents LabelAdditionalFields As RentaRia.LabelExt
    Friend WithEvents gbExportDetails As System.Windows.Forms.GroupBox
    Friend WithEvents gbCompanyDetails As System.Windows.Forms.GroupBox
    Friend WithEvents btnHelp As RentaRia.ButtonExt
    Friend WithEvents LabelCommentStatus As RentaRia.LabelExt
    Friend WithEvents progBar As System.Windows.Forms.ProgressBar
    Friend WithEvents nudMaxFamCnt As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelMax As RentaRia.LabelExt
    Friend WithEvents colChk As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colAddFldName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cboStatCmt As RentaRia.ComboBoxExt
    Friend WithEvents btnLastStatusCommentOfPatentFamily As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnLastStatusCommentOfDocument As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnHighestStatusCommentOfPatentFamily As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnNone As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnFamilyView As RentaRia.ButtonExt
    Friend WithEvents chkBxPub As RentaRia.CheckboxExt
    Friend WithEvents chkBxNoDocLink As RentaRia.CheckboxExt
    Friend WithEvents chkBxLegalStat As RentaRia.CheckboxExt
    Friend WithEvents chkBxInternalFamId As RentaRia.CheckboxExt
    Friend WithEvents chkBxPatentFamily As RentaRia.CheckboxExt
    Friend WithEvents chkBxFamLegalStat As RentaRia.CheckboxExt
    Friend WithEvents chkBxOppDate As RentaRia.CheckboxExt
    Friend WithEvents chkBxIPC As RentaRia.CheckboxExt
    Friend WithEvents chkCpc As RentaRia.CheckboxExt
    Friend WithEvents chkPdfLink As RentaRia.CheckboxExt
    Friend WithEvents chkGrant As RentaRia.CheckboxExt
    Friend WithEvents chkCititation As RentaRia.CheckboxExt
    Friend WithEvents chkBxSgt As RentaRia.CheckboxExt
    Friend WithEvents chkFiledYearNumb As RentaRia.CheckboxExt
    Friend WithEvents chkPriorityDate As RentaRia.CheckboxExt
    Friend WithEvents chkPriority As RentaRia.CheckboxExt
    Friend WithEvents LabelHintExcelExport As System.Windows.Forms.Label
    Friend WithEvents TopPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BiblioDataPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents CompanySpecificPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BottomPanel As System.Windows.Forms.TableLayoutPanel
End Class
