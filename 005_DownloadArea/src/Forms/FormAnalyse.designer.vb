Namespace Forms
Partial Class FormAnalyse
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur wird vom Windows Form-Designer benötigt.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich. Verwenden Sie nicht den Code-Editor zum Bearbeiten.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAnalyse))
        Me.fam_tlpFamSegYear = New System.Windows.Forms.TableLayoutPanel()
        Me.fam_imgFamSegYear = New System.Windows.Forms.PictureBox()
        Me.fam_tlpNudFamsPerSegPerYr = New System.Windows.Forms.TableLayoutPanel()
        Me.fam_nudFromFamSegYear = New System.Windows.Forms.NumericUpDown()
        Me.fam_lblToFamPerSegPrYr = New RentaRia.LabelExt()
        Me.fam_nudToFamSegYear = New System.Windows.Forms.NumericUpDown()
        Me.fam_lblFamSegYear = New RentaRia.LabelExt()
        Me.fam_tlpCntrYear = New System.Windows.Forms.TableLayoutPanel()
        Me.fam_lblCntrYear = New RentaRia.LabelExt()
        Me.fam_imgCntrYear = New System.Windows.Forms.PictureBox()
        Me.fam_tlpNudCtrPerYr = New System.Windows.Forms.TableLayoutPanel()
        Me.fam_nudToCntrYear = New System.Windows.Forms.NumericUpDown()
        Me.fam_nudFromCntrYear = New System.Windows.Forms.NumericUpDown()
        Me.fam_lblToCtrPrYr = New RentaRia.LabelExt()
        Me.fam_comboCountrysPerYear = New System.Windows.Forms.ComboBox()
        Me.btnOpen = New RentaRia.ButtonExt()
        Me.fam_lblCtrPie = New RentaRia.LabelExt()
        Me.fam_lblFamSegPie = New RentaRia.LabelExt()
        Me.fam_lblRs = New RentaRia.LabelExt()
        Me.fam_lblPatYear = New RentaRia.LabelExt()
        Me.fam_lblToPatPrYr = New RentaRia.LabelExt()
        Me.fam_lblAppYear = New RentaRia.LabelExt()
        Me.fam_lblTopEv = New RentaRia.LabelExt()
        Me.fam_lblFamSeg = New RentaRia.LabelExt()
        Me.fam_lblToEv = New RentaRia.LabelExt()
        Me.fam_lblTopCls = New RentaRia.LabelExt()
        Me.fam_lblToTopClass = New RentaRia.LabelExt()
        Me.fam_lblTopClassYear = New RentaRia.LabelExt()
        Me.lblDate = New RentaRia.LabelExt()
        Me.mem_lblToCtrPrYr = New RentaRia.LabelExt()
        Me.mem_lblCntrYear = New RentaRia.LabelExt()
        Me.mem_lblCtrPie = New RentaRia.LabelExt()
        Me.mem_lblPatYear = New RentaRia.LabelExt()
        Me.mem_lblToPatPrYr = New RentaRia.LabelExt()
        Me.mem_lblToApp = New RentaRia.LabelExt()
        Me.mem_lblRs = New RentaRia.LabelExt()
        Me.mem_lblTopClassYear = New RentaRia.LabelExt()
        Me.mem_lblTopClassTo = New RentaRia.LabelExt()
        Me.mem_lblTopClass = New RentaRia.LabelExt()
        Me.fam_lblToApp = New RentaRia.LabelExt()
        Me.fam_lblTopEvPerYear = New RentaRia.LabelExt()
        Me.mem_lblAppYear = New RentaRia.LabelExt()
        Me.optRead = New RentaRia.RadioButtonExt()
        Me.optNotRel = New RentaRia.RadioButtonExt()
        Me.optUnread = New RentaRia.RadioButtonExt()
        Me.optAll = New RentaRia.RadioButtonExt()
        Me.optSelected = New RentaRia.RadioButtonExt()
        Me.optDisplayed = New RentaRia.RadioButtonExt()
        Me.btnHelp = New RentaRia.ButtonExt()
        Me.cmdCancel = New RentaRia.ButtonExt()
        Me.fam_tlpFamSegPie = New System.Windows.Forms.TableLayoutPanel()
        Me.fam_imgFamSegPie = New System.Windows.Forms.PictureBox()
        Me.fam_tlpMain = New System.Windows.Forms.TableLayoutPanel()
        Me.fam_tlpLegalStatus = New System.Windows.Forms.TableLayoutPanel()
        Me.fam_imgTopRs = New System.Windows.Forms.PictureBox()
        Me.fam_tlpTopEv = New System.Windows.Forms.TableLayoutPanel()
        Me.fam_imgTopEv = New System.Windows.Forms.PictureBox()
        Me.fam_tlpPatYear = New System.Windows.Forms.TableLayoutPanel()
        Me.fam_imgPatYear = New System.Windows.Forms.PictureBox()
        Me.fam_tlpNudPatentsPerYr = New System.Windows.Forms.TableLayoutPanel()
        Me.fam_nudToPatYear = New System.Windows.Forms.NumericUpDown()
        Me.fam_nudFromPatYear = New System.Windows.Forms.NumericUpDown()
        Me.fam_tlpFamSeg = New System.Windows.Forms.TableLayoutPanel()
        Me.fam_imgFamSeg = New System.Windows.Forms.PictureBox()
        Me.fam_tlpCntrPie = New System.Windows.Forms.TableLayoutPanel()
        Me.fam_comboCountrys = New System.Windows.Forms.ComboBox()
        Me.fam_imgCntrCake = New System.Windows.Forms.PictureBox()
        Me.fam_tlpAppYear = New System.Windows.Forms.TableLayoutPanel()
        Me.fam_imgAppYear = New System.Windows.Forms.PictureBox()
        Me.fam_tlpNudAppPerYear = New System.Windows.Forms.TableLayoutPanel()
        Me.fam_nudToAppYear = New System.Windows.Forms.NumericUpDown()
        Me.fam_nudFromAppYear = New System.Windows.Forms.NumericUpDown()
        Me.fam_comboApplicantsPerYear = New System.Windows.Forms.ComboBox()
        Me.fam_tlpTopEvYr = New System.Windows.Forms.TableLayoutPanel()
        Me.fam_tlpNudEvPerYr = New System.Windows.Forms.TableLayoutPanel()
        Me.fam_nudToEvYear = New System.Windows.Forms.NumericUpDown()
        Me.fam_nudFromEvYear = New System.Windows.Forms.NumericUpDown()
        Me.fam_imgTopEvPerYear = New System.Windows.Forms.PictureBox()
        Me.fam_tlpTopClassYear = New System.Windows.Forms.TableLayoutPanel()
        Me.fam_imgTopClassYear = New System.Windows.Forms.PictureBox()
        Me.fam_tlpNudTopClass = New System.Windows.Forms.TableLayoutPanel()
        Me.fam_nudToTopClassYear = New System.Windows.Forms.NumericUpDown()
        Me.fam_nudFromTopClassYear = New System.Windows.Forms.NumericUpDown()
        Me.fam_comboTopClassYear = New System.Windows.Forms.ComboBox()
        Me.fam_tlpTopClass = New System.Windows.Forms.TableLayoutPanel()
        Me.fam_ComboTopClass = New System.Windows.Forms.ComboBox()
        Me.fam_imgTopClass = New System.Windows.Forms.PictureBox()
        Me.panlSeperatorLineBottom = New System.Windows.Forms.Panel()
        Me.tlpTopOptions = New System.Windows.Forms.TableLayoutPanel()
        Me.comboDate = New System.Windows.Forms.ComboBox()
        Me.tabCtrl = New System.Windows.Forms.TabControl()
        Me.tabPgFam = New System.Windows.Forms.TabPage()
        Me.tabPgMem = New System.Windows.Forms.TabPage()
        Me.mem_tlpMain = New System.Windows.Forms.TableLayoutPanel()
        Me.mem_tlpCntrYear = New System.Windows.Forms.TableLayoutPanel()
        Me.mem_tlpNudCtrPerYr = New System.Windows.Forms.TableLayoutPanel()
        Me.mem_nudToCntrYear = New System.Windows.Forms.NumericUpDown()
        Me.mem_nudFromCntrYear = New System.Windows.Forms.NumericUpDown()
        Me.mem_imgCntrYear = New System.Windows.Forms.PictureBox()
        Me.mem_comboCountrysPerYear = New System.Windows.Forms.ComboBox()
        Me.mem_tlpCntrPie = New System.Windows.Forms.TableLayoutPanel()
        Me.mem_comboCountrys = New System.Windows.Forms.ComboBox()
        Me.mem_imgCntrCake = New System.Windows.Forms.PictureBox()
        Me.mem_tlpPatYear = New System.Windows.Forms.TableLayoutPanel()
        Me.mem_imgPatYear = New System.Windows.Forms.PictureBox()
        Me.mem_tlpNudPatentsPerYr = New System.Windows.Forms.TableLayoutPanel()
        Me.mem_nudToPatYear = New System.Windows.Forms.NumericUpDown()
        Me.mem_nudFromPatYear = New System.Windows.Forms.NumericUpDown()
        Me.mem_tlpAppYear = New System.Windows.Forms.TableLayoutPanel()
        Me.mem_imgAppYear = New System.Windows.Forms.PictureBox()
        Me.mem_tlpNudAppPerYear = New System.Windows.Forms.TableLayoutPanel()
        Me.mem_nudToAppYear = New System.Windows.Forms.NumericUpDown()
        Me.mem_nudFromAppYear = New System.Windows.Forms.NumericUpDown()
        Me.mem_comboApplicantsPerYear = New System.Windows.Forms.ComboBox()
        Me.mem_tlpLegalStatus = New System.Windows.Forms.TableLayoutPanel()
        Me.mem_imgTopRs = New System.Windows.Forms.PictureBox()
        Me.mem_tlpTopClassYear = New System.Windows.Forms.TableLayoutPanel()
        Me.mem_imgTopClassYear = New System.Windows.Forms.PictureBox()
        Me.mem_tlpNudTopClass = New System.Windows.Forms.TableLayoutPanel()
        Me.mem_nudToTopClassYear = New System.Windows.Forms.NumericUpDown()
        Me.mem_nudFromTopClassYear = New System.Windows.Forms.NumericUpDown()
        Me.mem_comboTopClassYear = New System.Windows.Forms.ComboBox()
        Me.mem_tlpTopClass = New System.Windows.Forms.TableLayoutPanel()
        Me.mem_comboTopClass = New System.Windows.Forms.ComboBox()
        Me.mem_imgTopClass = New System.Windows.Forms.PictureBox()
        Me.tlpMain = New System.Windows.Forms.TableLayoutPanel()
        Me.panlSeperatorLineTop = New System.Windows.Forms.Panel()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.fam_tlpFamSegYear.SuspendLayout()
        CType(Me.fam_imgFamSegYear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fam_tlpNudFamsPerSegPerYr.SuspendLayout()
        CType(Me.fam_nudFromFamSegYear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fam_nudToFamSegYear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fam_tlpCntrYear.SuspendLayout()
        CType(Me.fam_imgCntrYear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fam_tlpNudCtrPerYr.SuspendLayout()
        CType(Me.fam_nudToCntrYear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fam_nudFromCntrYear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fam_tlpFamSegPie.SuspendLayout()
        CType(Me.fam_imgFamSegPie, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fam_tlpMain.SuspendLayout()
        Me.fam_tlpLegalStatus.SuspendLayout()
        CType(Me.fam_imgTopRs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fam_tlpTopEv.SuspendLayout()
        CType(Me.fam_imgTopEv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fam_tlpPatYear.SuspendLayout()
        CType(Me.fam_imgPatYear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fam_tlpNudPatentsPerYr.SuspendLayout()
        CType(Me.fam_nudToPatYear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fam_nudFromPatYear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fam_tlpFamSeg.SuspendLayout()
        CType(Me.fam_imgFamSeg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fam_tlpCntrPie.SuspendLayout()
        CType(Me.fam_imgCntrCake, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fam_tlpAppYear.SuspendLayout()
        CType(Me.fam_imgAppYear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fam_tlpNudAppPerYear.SuspendLayout()
        CType(Me.fam_nudToAppYear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fam_nudFromAppYear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fam_tlpTopEvYr.SuspendLayout()
        Me.fam_tlpNudEvPerYr.SuspendLayout()
        CType(Me.fam_nudToEvYear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fam_nudFromEvYear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fam_imgTopEvPerYear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fam_tlpTopClassYear.SuspendLayout()
        CType(Me.fam_imgTopClassYear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fam_tlpNudTopClass.SuspendLayout()
        CType(Me.fam_nudToTopClassYear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fam_nudFromTopClassYear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fam_tlpTopClass.SuspendLayout()
        CType(Me.fam_imgTopClass, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlpTopOptions.SuspendLayout()
        Me.tabCtrl.SuspendLayout()
        Me.tabPgFam.SuspendLayout()
        Me.tabPgMem.SuspendLayout()
        Me.mem_tlpMain.SuspendLayout()
        Me.mem_tlpCntrYear.SuspendLayout()
        Me.mem_tlpNudCtrPerYr.SuspendLayout()
        CType(Me.mem_nudToCntrYear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mem_nudFromCntrYear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mem_imgCntrYear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mem_tlpCntrPie.SuspendLayout()
        CType(Me.mem_imgCntrCake, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mem_tlpPatYear.SuspendLayout()
        CType(Me.mem_imgPatYear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mem_tlpNudPatentsPerYr.SuspendLayout()
        CType(Me.mem_nudToPatYear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mem_nudFromPatYear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mem_tlpAppYear.SuspendLayout()
        CType(Me.mem_imgAppYear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mem_tlpNudAppPerYear.SuspendLayout()
        CType(Me.mem_nudToAppYear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mem_nudFromAppYear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mem_tlpLegalStatus.SuspendLayout()
        CType(Me.mem_imgTopRs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mem_tlpTopClassYear.SuspendLayout()
        CType(Me.mem_imgTopClassYear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mem_tlpNudTopClass.SuspendLayout()
        CType(Me.mem_nudToTopClassYear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mem_nudFromTopClassYear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mem_tlpTopClass.SuspendLayout()
        CType(Me.mem_imgTopClass, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlpMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'fam_tlpFamSegYear
        '
        Me.fam_tlpFamSegYear.ColumnCount = 1
        Me.fam_tlpFamSegYear.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.fam_tlpFamSegYear.Controls.Add(Me.fam_imgFamSegYear, 0, 1)
        Me.fam_tlpFamSegYear.Controls.Add(Me.fam_tlpNudFamsPerSegPerYr, 0, 2)
        Me.fam_tlpFamSegYear.Controls.Add(Me.fam_lblFamSegYear, 0, 0)
        Me.fam_tlpFamSegYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_tlpFamSegYear.Location = New System.Drawing.Point(3, 170)
        Me.fam_tlpFamSegYear.Name = "fam_tlpFamSegYear"
        Me.fam_tlpFamSegYear.RowCount = 3
        Me.fam_tlpFamSegYear.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.fam_tlpFamSegYear.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.fam_tlpFamSegYear.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.fam_tlpFamSegYear.Size = New System.Drawing.Size(216, 161)
        Me.fam_tlpFamSegYear.TabIndex = 2
        '
        'fam_imgFamSegYear
        '
        Me.fam_imgFamSegYear.BackColor = System.Drawing.Color.WhiteSmoke
        Me.fam_imgFamSegYear.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.fam_imgFamSegYear.Cursor = System.Windows.Forms.Cursors.Hand
        Me.fam_imgFamSegYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_imgFamSegYear.Image = My.Resources.Resources.FamsPerSegPerYear
        Me.fam_imgFamSegYear.Location = New System.Drawing.Point(3, 23)
        Me.fam_imgFamSegYear.Name = "fam_imgFamSegYear"
        Me.fam_imgFamSegYear.Size = New System.Drawing.Size(210, 95)
        Me.fam_imgFamSegYear.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.fam_imgFamSegYear.TabIndex = 24
        Me.fam_imgFamSegYear.TabStop = False
        '
        'fam_tlpNudFamsPerSegPerYr
        '
        Me.fam_tlpNudFamsPerSegPerYr.AutoSize = True
        Me.fam_tlpNudFamsPerSegPerYr.ColumnCount = 3
        Me.fam_tlpNudFamsPerSegPerYr.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.fam_tlpNudFamsPerSegPerYr.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.fam_tlpNudFamsPerSegPerYr.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.fam_tlpNudFamsPerSegPerYr.Controls.Add(Me.fam_nudFromFamSegYear, 0, 0)
        Me.fam_tlpNudFamsPerSegPerYr.Controls.Add(Me.fam_lblToFamPerSegPrYr, 1, 0)
        Me.fam_tlpNudFamsPerSegPerYr.Controls.Add(Me.fam_nudToFamSegYear, 2, 0)
        Me.fam_tlpNudFamsPerSegPerYr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_tlpNudFamsPerSegPerYr.Location = New System.Drawing.Point(3, 124)
        Me.fam_tlpNudFamsPerSegPerYr.Name = "fam_tlpNudFamsPerSegPerYr"
        Me.fam_tlpNudFamsPerSegPerYr.RowCount = 1
        Me.fam_tlpNudFamsPerSegPerYr.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.fam_tlpNudFamsPerSegPerYr.Size = New System.Drawing.Size(210, 34)
        Me.fam_tlpNudFamsPerSegPerYr.TabIndex = 24
        '
        'fam_nudFromFamSegYear
        '
        Me.fam_nudFromFamSegYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_nudFromFamSegYear.Location = New System.Drawing.Point(3, 3)
        Me.fam_nudFromFamSegYear.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.fam_nudFromFamSegYear.Minimum = New Decimal(New Integer() {1600, 0, 0, 0})
        Me.fam_nudFromFamSegYear.Name = "fam_nudFromFamSegYear"
        Me.fam_nudFromFamSegYear.Size = New System.Drawing.Size(78, 28)
        Me.fam_nudFromFamSegYear.TabIndex = 15
        Me.fam_nudFromFamSegYear.Value = New Decimal(New Integer() {1900, 0, 0, 0})
        '
        'fam_lblToFamPerSegPrYr
        '
        Me.fam_lblToFamPerSegPrYr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_lblToFamPerSegPrYr.Location = New System.Drawing.Point(87, 6)
        Me.fam_lblToFamPerSegPrYr.Margin = New System.Windows.Forms.Padding(3, 6, 3, 6)
        Me.fam_lblToFamPerSegPrYr.Name = "fam_lblToFamPerSegPrYr"
        Me.fam_lblToFamPerSegPrYr.Size = New System.Drawing.Size(36, 20)
        Me.fam_lblToFamPerSegPrYr.TabIndex = 13
        Me.fam_lblToFamPerSegPrYr.Text = "bis"
        Me.fam_lblToFamPerSegPrYr.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'fam_nudToFamSegYear
        '
        Me.fam_nudToFamSegYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_nudToFamSegYear.Location = New System.Drawing.Point(129, 3)
        Me.fam_nudToFamSegYear.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.fam_nudToFamSegYear.Minimum = New Decimal(New Integer() {1600, 0, 0, 0})
        Me.fam_nudToFamSegYear.Name = "fam_nudToFamSegYear"
        Me.fam_nudToFamSegYear.Size = New System.Drawing.Size(78, 28)
        Me.fam_nudToFamSegYear.TabIndex = 16
        Me.fam_nudToFamSegYear.Value = New Decimal(New Integer() {1900, 0, 0, 0})
        '
        'fam_lblFamSegYear
        '
        Me.fam_lblFamSegYear.AutoSize = True
        Me.fam_lblFamSegYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_lblFamSegYear.Location = New System.Drawing.Point(3, 0)
        Me.fam_lblFamSegYear.Name = "fam_lblFamSegYear"
        Me.fam_lblFamSegYear.Size = New System.Drawing.Size(210, 20)
        Me.fam_lblFamSegYear.TabIndex = 24
        Me.fam_lblFamSegYear.Text = "Familien pro Ordne..."
        Me.fam_lblFamSegYear.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'fam_tlpCntrYear
        '
        Me.fam_tlpCntrYear.ColumnCount = 1
        Me.fam_tlpCntrYear.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.fam_tlpCntrYear.Controls.Add(Me.fam_lblCntrYear, 0, 0)
        Me.fam_tlpCntrYear.Controls.Add(Me.fam_imgCntrYear, 0, 2)
        Me.fam_tlpCntrYear.Controls.Add(Me.fam_tlpNudCtrPerYr, 0, 3)
        Me.fam_tlpCntrYear.Controls.Add(Me.fam_comboCountrysPerYear, 0, 1)
        Me.fam_tlpCntrYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_tlpCntrYear.Location = New System.Drawing.Point(3, 3)
        Me.fam_tlpCntrYear.Name = "fam_tlpCntrYear"
        Me.fam_tlpCntrYear.RowCount = 4
        Me.fam_tlpCntrYear.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.fam_tlpCntrYear.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.fam_tlpCntrYear.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.fam_tlpCntrYear.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.fam_tlpCntrYear.Size = New System.Drawing.Size(216, 161)
        Me.fam_tlpCntrYear.TabIndex = 0
        '
        'fam_lblCntrYear
        '
        Me.fam_lblCntrYear.AutoSize = True
        Me.fam_lblCntrYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_lblCntrYear.Location = New System.Drawing.Point(3, 0)
        Me.fam_lblCntrYear.Name = "fam_lblCntrYear"
        Me.fam_lblCntrYear.Size = New System.Drawing.Size(210, 20)
        Me.fam_lblCntrYear.TabIndex = 24
        Me.fam_lblCntrYear.Text = "Länder (familienbas..."
        Me.fam_lblCntrYear.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'fam_imgCntrYear
        '
        Me.fam_imgCntrYear.BackColor = System.Drawing.Color.WhiteSmoke
        Me.fam_imgCntrYear.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.fam_imgCntrYear.Cursor = System.Windows.Forms.Cursors.Hand
        Me.fam_imgCntrYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_imgCntrYear.Image = My.Resources.Resources.CcPerYear
        Me.fam_imgCntrYear.Location = New System.Drawing.Point(3, 57)
        Me.fam_imgCntrYear.Name = "fam_imgCntrYear"
        Me.fam_imgCntrYear.Size = New System.Drawing.Size(210, 61)
        Me.fam_imgCntrYear.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.fam_imgCntrYear.TabIndex = 24
        Me.fam_imgCntrYear.TabStop = False
        '
        'fam_tlpNudCtrPerYr
        '
        Me.fam_tlpNudCtrPerYr.AutoSize = True
        Me.fam_tlpNudCtrPerYr.ColumnCount = 3
        Me.fam_tlpNudCtrPerYr.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.fam_tlpNudCtrPerYr.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.fam_tlpNudCtrPerYr.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.fam_tlpNudCtrPerYr.Controls.Add(Me.fam_nudToCntrYear, 2, 0)
        Me.fam_tlpNudCtrPerYr.Controls.Add(Me.fam_nudFromCntrYear, 0, 0)
        Me.fam_tlpNudCtrPerYr.Controls.Add(Me.fam_lblToCtrPrYr, 1, 0)
        Me.fam_tlpNudCtrPerYr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_tlpNudCtrPerYr.Location = New System.Drawing.Point(3, 124)
        Me.fam_tlpNudCtrPerYr.Name = "fam_tlpNudCtrPerYr"
        Me.fam_tlpNudCtrPerYr.RowCount = 1
        Me.fam_tlpNudCtrPerYr.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.fam_tlpNudCtrPerYr.Size = New System.Drawing.Size(210, 34)
        Me.fam_tlpNudCtrPerYr.TabIndex = 24
        '
        'fam_nudToCntrYear
        '
        Me.fam_nudToCntrYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_nudToCntrYear.Location = New System.Drawing.Point(129, 3)
        Me.fam_nudToCntrYear.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.fam_nudToCntrYear.Minimum = New Decimal(New Integer() {1600, 0, 0, 0})
        Me.fam_nudToCntrYear.Name = "fam_nudToCntrYear"
        Me.fam_nudToCntrYear.Size = New System.Drawing.Size(78, 28)
        Me.fam_nudToCntrYear.TabIndex = 16
        Me.fam_nudToCntrYear.Value = New Decimal(New Integer() {1900, 0, 0, 0})
        '
        'fam_nudFromCntrYear
        '
        Me.fam_nudFromCntrYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_nudFromCntrYear.Location = New System.Drawing.Point(3, 3)
        Me.fam_nudFromCntrYear.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.fam_nudFromCntrYear.Minimum = New Decimal(New Integer() {1600, 0, 0, 0})
        Me.fam_nudFromCntrYear.Name = "fam_nudFromCntrYear"
        Me.fam_nudFromCntrYear.Size = New System.Drawing.Size(78, 28)
        Me.fam_nudFromCntrYear.TabIndex = 15
        Me.fam_nudFromCntrYear.Value = New Decimal(New Integer() {1900, 0, 0, 0})
        '
        'fam_lblToCtrPrYr
        '
        Me.fam_lblToCtrPrYr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_lblToCtrPrYr.Location = New System.Drawing.Point(87, 6)
        Me.fam_lblToCtrPrYr.Margin = New System.Windows.Forms.Padding(3, 6, 3, 6)
        Me.fam_lblToCtrPrYr.Name = "fam_lblToCtrPrYr"
        Me.fam_lblToCtrPrYr.Size = New System.Drawing.Size(36, 20)
        Me.fam_lblToCtrPrYr.TabIndex = 13
        Me.fam_lblToCtrPrYr.Text = "bis"
        Me.fam_lblToCtrPrYr.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'fam_comboCountrysPerYear
        '
        Me.fam_comboCountrysPerYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_comboCountrysPerYear.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.fam_comboCountrysPerYear.FormattingEnabled = True
        Me.fam_comboCountrysPerYear.Location = New System.Drawing.Point(3, 23)
        Me.fam_comboCountrysPerYear.Name = "fam_comboCountrysPerYear"
        Me.fam_comboCountrysPerYear.Size = New System.Drawing.Size(210, 28)
        Me.fam_comboCountrysPerYear.TabIndex = 25
        '
        'btnOpen
        '
        Me.btnOpen.AutoSize = True
        Me.btnOpen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnOpen.Location = New System.Drawing.Point(615, 33)
        Me.btnOpen.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(238, 26)
        Me.btnOpen.TabIndex = 28
        Me.btnOpen.ReadState = RentaRia.ReadingProgressBar.eReadState.Undefined
        Me.btnOpen.Text = "Gespeichertes Diag..."
        Me.btnOpen.TooltipText = ""
        Me.btnOpen.UseVisualStyleBackColor = True
        '
        'fam_lblCtrPie
        '
        Me.fam_lblCtrPie.AutoSize = True
        Me.fam_lblCtrPie.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_lblCtrPie.Location = New System.Drawing.Point(3, 0)
        Me.fam_lblCtrPie.Name = "fam_lblCtrPie"
        Me.fam_lblCtrPie.Size = New System.Drawing.Size(210, 20)
        Me.fam_lblCtrPie.TabIndex = 1
        Me.fam_lblCtrPie.Text = "Länder (familienbas..."
        Me.fam_lblCtrPie.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'fam_lblFamSegPie
        '
        Me.fam_lblFamSegPie.AutoSize = True
        Me.fam_lblFamSegPie.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_lblFamSegPie.Location = New System.Drawing.Point(3, 0)
        Me.fam_lblFamSegPie.Name = "fam_lblFamSegPie"
        Me.fam_lblFamSegPie.Size = New System.Drawing.Size(210, 20)
        Me.fam_lblFamSegPie.TabIndex = 25
        Me.fam_lblFamSegPie.Text = "Familien pro Ordner"
        Me.fam_lblFamSegPie.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'fam_lblRs
        '
        Me.fam_lblRs.AutoSize = True
        Me.fam_lblRs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_lblRs.Location = New System.Drawing.Point(3, 0)
        Me.fam_lblRs.Name = "fam_lblRs"
        Me.fam_lblRs.Size = New System.Drawing.Size(212, 20)
        Me.fam_lblRs.TabIndex = 26
        Me.fam_lblRs.Text = "Rechtsstand (Famili..."
        Me.fam_lblRs.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'fam_lblPatYear
        '
        Me.fam_lblPatYear.AutoSize = True
        Me.fam_lblPatYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_lblPatYear.Location = New System.Drawing.Point(3, 0)
        Me.fam_lblPatYear.Name = "fam_lblPatYear"
        Me.fam_lblPatYear.Size = New System.Drawing.Size(210, 20)
        Me.fam_lblPatYear.TabIndex = 24
        Me.fam_lblPatYear.Text = "Familien pro Jahr"
        Me.fam_lblPatYear.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'fam_lblToPatPrYr
        '
        Me.fam_lblToPatPrYr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_lblToPatPrYr.Location = New System.Drawing.Point(87, 6)
        Me.fam_lblToPatPrYr.Margin = New System.Windows.Forms.Padding(3, 6, 3, 6)
        Me.fam_lblToPatPrYr.Name = "fam_lblToPatPrYr"
        Me.fam_lblToPatPrYr.Size = New System.Drawing.Size(36, 20)
        Me.fam_lblToPatPrYr.TabIndex = 13
        Me.fam_lblToPatPrYr.Text = "bis"
        Me.fam_lblToPatPrYr.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'fam_lblAppYear
        '
        Me.fam_lblAppYear.AutoSize = True
        Me.fam_lblAppYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_lblAppYear.Location = New System.Drawing.Point(3, 0)
        Me.fam_lblAppYear.Name = "fam_lblAppYear"
        Me.fam_lblAppYear.Size = New System.Drawing.Size(212, 20)
        Me.fam_lblAppYear.TabIndex = 24
        Me.fam_lblAppYear.Text = "Anmelder pro Famil..."
        Me.fam_lblAppYear.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'fam_lblTopEv
        '
        Me.fam_lblTopEv.AutoSize = True
        Me.fam_lblTopEv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_lblTopEv.Location = New System.Drawing.Point(3, 0)
        Me.fam_lblTopEv.Name = "fam_lblTopEv"
        Me.fam_lblTopEv.Size = New System.Drawing.Size(210, 20)
        Me.fam_lblTopEv.TabIndex = 0
        Me.fam_lblTopEv.Text = "Bewertungen pro F..."
        Me.fam_lblTopEv.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'fam_lblFamSeg
        '
        Me.fam_lblFamSeg.AutoSize = True
        Me.fam_lblFamSeg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_lblFamSeg.Location = New System.Drawing.Point(3, 0)
        Me.fam_lblFamSeg.Name = "fam_lblFamSeg"
        Me.fam_lblFamSeg.Size = New System.Drawing.Size(210, 20)
        Me.fam_lblFamSeg.TabIndex = 24
        Me.fam_lblFamSeg.Text = "Familien pro Ordne..."
        Me.fam_lblFamSeg.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'fam_lblToEv
        '
        Me.fam_lblToEv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_lblToEv.Location = New System.Drawing.Point(87, 6)
        Me.fam_lblToEv.Margin = New System.Windows.Forms.Padding(3, 6, 3, 6)
        Me.fam_lblToEv.Name = "fam_lblToEv"
        Me.fam_lblToEv.Size = New System.Drawing.Size(36, 20)
        Me.fam_lblToEv.TabIndex = 13
        Me.fam_lblToEv.Text = "bis"
        Me.fam_lblToEv.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'fam_lblTopCls
        '
        Me.fam_lblTopCls.AutoSize = True
        Me.fam_lblTopCls.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_lblTopCls.Location = New System.Drawing.Point(3, 0)
        Me.fam_lblTopCls.Name = "fam_lblTopCls"
        Me.fam_lblTopCls.Size = New System.Drawing.Size(212, 20)
        Me.fam_lblTopCls.TabIndex = 25
        Me.fam_lblTopCls.Text = "Klassifizierung"
        Me.fam_lblTopCls.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'fam_lblToTopClass
        '
        Me.fam_lblToTopClass.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_lblToTopClass.Location = New System.Drawing.Point(87, 6)
        Me.fam_lblToTopClass.Margin = New System.Windows.Forms.Padding(3, 6, 3, 6)
        Me.fam_lblToTopClass.Name = "fam_lblToTopClass"
        Me.fam_lblToTopClass.Size = New System.Drawing.Size(36, 20)
        Me.fam_lblToTopClass.TabIndex = 13
        Me.fam_lblToTopClass.Text = "bis"
        Me.fam_lblToTopClass.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'fam_lblTopClassYear
        '
        Me.fam_lblTopClassYear.AutoSize = True
        Me.fam_lblTopClassYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_lblTopClassYear.Location = New System.Drawing.Point(3, 0)
        Me.fam_lblTopClassYear.Name = "fam_lblTopClassYear"
        Me.fam_lblTopClassYear.Size = New System.Drawing.Size(210, 20)
        Me.fam_lblTopClassYear.TabIndex = 24
        Me.fam_lblTopClassYear.Text = "Klassifizierung pro J..."
        Me.fam_lblTopClassYear.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblDate
        '
        Me.lblDate.AutoSize = True
        Me.lblDate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDate.Location = New System.Drawing.Point(543, 6)
        Me.lblDate.Margin = New System.Windows.Forms.Padding(3, 6, 3, 6)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(66, 20)
        Me.lblDate.TabIndex = 27
        Me.lblDate.Text = "Dat..."
        Me.lblDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'mem_lblToCtrPrYr
        '
        Me.mem_lblToCtrPrYr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_lblToCtrPrYr.Location = New System.Drawing.Point(87, 6)
        Me.mem_lblToCtrPrYr.Margin = New System.Windows.Forms.Padding(3, 6, 3, 6)
        Me.mem_lblToCtrPrYr.Name = "mem_lblToCtrPrYr"
        Me.mem_lblToCtrPrYr.Size = New System.Drawing.Size(36, 20)
        Me.mem_lblToCtrPrYr.TabIndex = 13
        Me.mem_lblToCtrPrYr.Text = "bis"
        Me.mem_lblToCtrPrYr.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'mem_lblCntrYear
        '
        Me.mem_lblCntrYear.AutoSize = True
        Me.mem_lblCntrYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_lblCntrYear.Location = New System.Drawing.Point(3, 0)
        Me.mem_lblCntrYear.Name = "mem_lblCntrYear"
        Me.mem_lblCntrYear.Size = New System.Drawing.Size(210, 20)
        Me.mem_lblCntrYear.TabIndex = 25
        Me.mem_lblCntrYear.Text = "Länder (patentba..."
        Me.mem_lblCntrYear.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'mem_lblCtrPie
        '
        Me.mem_lblCtrPie.AutoSize = True
        Me.mem_lblCtrPie.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_lblCtrPie.Location = New System.Drawing.Point(3, 0)
        Me.mem_lblCtrPie.Name = "mem_lblCtrPie"
        Me.mem_lblCtrPie.Size = New System.Drawing.Size(210, 20)
        Me.mem_lblCtrPie.TabIndex = 1
        Me.mem_lblCtrPie.Text = "Länder (pat..."
        Me.mem_lblCtrPie.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'mem_lblPatYear
        '
        Me.mem_lblPatYear.AutoSize = True
        Me.mem_lblPatYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_lblPatYear.Location = New System.Drawing.Point(3, 0)
        Me.mem_lblPatYear.Name = "mem_lblPatYear"
        Me.mem_lblPatYear.Size = New System.Drawing.Size(210, 20)
        Me.mem_lblPatYear.TabIndex = 24
        Me.mem_lblPatYear.Text = "Patente pro Jahr"
        Me.mem_lblPatYear.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'mem_lblToPatPrYr
        '
        Me.mem_lblToPatPrYr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_lblToPatPrYr.Location = New System.Drawing.Point(87, 6)
        Me.mem_lblToPatPrYr.Margin = New System.Windows.Forms.Padding(3, 6, 3, 6)
        Me.mem_lblToPatPrYr.Name = "mem_lblToPatPrYr"
        Me.mem_lblToPatPrYr.Size = New System.Drawing.Size(36, 20)
        Me.mem_lblToPatPrYr.TabIndex = 13
        Me.mem_lblToPatPrYr.Text = "bis"
        Me.mem_lblToPatPrYr.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'mem_lblToApp
        '
        Me.mem_lblToApp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_lblToApp.Location = New System.Drawing.Point(87, 6)
        Me.mem_lblToApp.Margin = New System.Windows.Forms.Padding(3, 6, 3, 6)
        Me.mem_lblToApp.Name = "mem_lblToApp"
        Me.mem_lblToApp.Size = New System.Drawing.Size(36, 20)
        Me.mem_lblToApp.TabIndex = 13
        Me.mem_lblToApp.Text = "bis"
        Me.mem_lblToApp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'mem_lblRs
        '
        Me.mem_lblRs.AutoSize = True
        Me.mem_lblRs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_lblRs.Location = New System.Drawing.Point(3, 0)
        Me.mem_lblRs.Name = "mem_lblRs"
        Me.mem_lblRs.Size = New System.Drawing.Size(210, 20)
        Me.mem_lblRs.TabIndex = 26
        Me.mem_lblRs.Text = "Rechtsstand ..."
        Me.mem_lblRs.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'mem_lblTopClassYear
        '
        Me.mem_lblTopClassYear.AutoSize = True
        Me.mem_lblTopClassYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_lblTopClassYear.Location = New System.Drawing.Point(3, 0)
        Me.mem_lblTopClassYear.Name = "mem_lblTopClassYear"
        Me.mem_lblTopClassYear.Size = New System.Drawing.Size(210, 20)
        Me.mem_lblTopClassYear.TabIndex = 24
        Me.mem_lblTopClassYear.Text = "Klassifizierung p..."
        Me.mem_lblTopClassYear.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'mem_lblTopClassTo
        '
        Me.mem_lblTopClassTo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_lblTopClassTo.Location = New System.Drawing.Point(87, 6)
        Me.mem_lblTopClassTo.Margin = New System.Windows.Forms.Padding(3, 6, 3, 6)
        Me.mem_lblTopClassTo.Name = "mem_lblTopClassTo"
        Me.mem_lblTopClassTo.Size = New System.Drawing.Size(36, 20)
        Me.mem_lblTopClassTo.TabIndex = 13
        Me.mem_lblTopClassTo.Text = "bis"
        Me.mem_lblTopClassTo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'mem_lblTopClass
        '
        Me.mem_lblTopClass.AutoSize = True
        Me.mem_lblTopClass.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_lblTopClass.Location = New System.Drawing.Point(3, 0)
        Me.mem_lblTopClass.Name = "mem_lblTopClass"
        Me.mem_lblTopClass.Size = New System.Drawing.Size(210, 20)
        Me.mem_lblTopClass.TabIndex = 25
        Me.mem_lblTopClass.Text = "Klassifizierung"
        Me.mem_lblTopClass.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'fam_lblToApp
        '
        Me.fam_lblToApp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_lblToApp.Location = New System.Drawing.Point(87, 6)
        Me.fam_lblToApp.Margin = New System.Windows.Forms.Padding(3, 6, 3, 6)
        Me.fam_lblToApp.Name = "fam_lblToApp"
        Me.fam_lblToApp.Size = New System.Drawing.Size(36, 20)
        Me.fam_lblToApp.TabIndex = 13
        Me.fam_lblToApp.Text = "bis"
        Me.fam_lblToApp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'fam_lblTopEvPerYear
        '
        Me.fam_lblTopEvPerYear.AutoSize = True
        Me.fam_lblTopEvPerYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_lblTopEvPerYear.Location = New System.Drawing.Point(3, 0)
        Me.fam_lblTopEvPerYear.Name = "fam_lblTopEvPerYear"
        Me.fam_lblTopEvPerYear.Size = New System.Drawing.Size(210, 20)
        Me.fam_lblTopEvPerYear.TabIndex = 2
        Me.fam_lblTopEvPerYear.Text = "Bewertungen pro F..."
        Me.fam_lblTopEvPerYear.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'mem_lblAppYear
        '
        Me.mem_lblAppYear.AutoSize = True
        Me.mem_lblAppYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_lblAppYear.Location = New System.Drawing.Point(3, 0)
        Me.mem_lblAppYear.Name = "mem_lblAppYear"
        Me.mem_lblAppYear.Size = New System.Drawing.Size(212, 20)
        Me.mem_lblAppYear.TabIndex = 24
        Me.mem_lblAppYear.Text = "Anmelder pro Pate..."
        Me.mem_lblAppYear.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'optRead
        '
        Me.optRead.AutoSize = True
        Me.optRead.Dock = System.Windows.Forms.DockStyle.Fill
        Me.optRead.Location = New System.Drawing.Point(3, 33)
        Me.optRead.Name = "optRead"
        Me.optRead.Size = New System.Drawing.Size(174, 26)
        Me.optRead.TabIndex = 8
        Me.optRead.Text = "Gelesene Erge..."
        Me.optRead.UseVisualStyleBackColor = True
        '
        'optNotRel
        '
        Me.optNotRel.AutoSize = True
        Me.optNotRel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.optNotRel.Location = New System.Drawing.Point(183, 33)
        Me.optNotRel.Name = "optNotRel"
        Me.optNotRel.Size = New System.Drawing.Size(174, 26)
        Me.optNotRel.TabIndex = 9
        Me.optNotRel.Text = "Nicht relevant..."
        Me.optNotRel.UseVisualStyleBackColor = True
        '
        'optUnread
        '
        Me.optUnread.AutoSize = True
        Me.optUnread.Dock = System.Windows.Forms.DockStyle.Fill
        Me.optUnread.Location = New System.Drawing.Point(363, 33)
        Me.optUnread.Name = "optUnread"
        Me.optUnread.Size = New System.Drawing.Size(174, 26)
        Me.optUnread.TabIndex = 10
        Me.optUnread.Text = "Ungelesene E..."
        Me.optUnread.UseVisualStyleBackColor = True
        '
        'optAll
        '
        Me.optAll.AutoSize = True
        Me.optAll.Checked = True
        Me.optAll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.optAll.Location = New System.Drawing.Point(3, 3)
        Me.optAll.Name = "optAll"
        Me.optAll.Size = New System.Drawing.Size(174, 26)
        Me.optAll.TabIndex = 5
        Me.optAll.TabStop = True
        Me.optAll.Text = "Alle gefunden..."
        Me.optAll.UseVisualStyleBackColor = True
        '
        'optSelected
        '
        Me.optSelected.AutoSize = True
        Me.optSelected.Dock = System.Windows.Forms.DockStyle.Fill
        Me.optSelected.Location = New System.Drawing.Point(183, 3)
        Me.optSelected.Name = "optSelected"
        Me.optSelected.Size = New System.Drawing.Size(174, 26)
        Me.optSelected.TabIndex = 6
        Me.optSelected.Text = "Ausgewählte E..."
        Me.optSelected.UseVisualStyleBackColor = True
        '
        'optDisplayed
        '
        Me.optDisplayed.AutoSize = True
        Me.optDisplayed.Dock = System.Windows.Forms.DockStyle.Fill
        Me.optDisplayed.Location = New System.Drawing.Point(363, 3)
        Me.optDisplayed.Name = "optDisplayed"
        Me.optDisplayed.Size = New System.Drawing.Size(174, 26)
        Me.optDisplayed.TabIndex = 7
        Me.optDisplayed.Text = "Angezeigte E..."
        Me.optDisplayed.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnHelp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnHelp.Location = New System.Drawing.Point(859, 3)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(42, 26)
        Me.btnHelp.TabIndex = 25
        Me.btnHelp.ReadState = RentaRia.ReadingProgressBar.eReadState.Undefined
        Me.btnHelp.Text = "?"
        Me.btnHelp.TooltipText = ""
        Me.btnHelp.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.Color.White
        Me.cmdCancel.Image = My.Resources.Resources.dooropenin
        Me.cmdCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdCancel.Location = New System.Drawing.Point(788, 633)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(119, 26)
        Me.cmdCancel.TabIndex = 25
        Me.cmdCancel.ReadState = RentaRia.ReadingProgressBar.eReadState.Undefined
        Me.cmdCancel.Text = "Schließen"
        Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdCancel.TooltipText = ""
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'fam_tlpFamSegPie
        '
        Me.fam_tlpFamSegPie.ColumnCount = 1
        Me.fam_tlpFamSegPie.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.fam_tlpFamSegPie.Controls.Add(Me.fam_lblFamSegPie, 0, 0)
        Me.fam_tlpFamSegPie.Controls.Add(Me.fam_imgFamSegPie, 0, 1)
        Me.fam_tlpFamSegPie.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_tlpFamSegPie.Location = New System.Drawing.Point(225, 170)
        Me.fam_tlpFamSegPie.Name = "fam_tlpFamSegPie"
        Me.fam_tlpFamSegPie.RowCount = 3
        Me.fam_tlpFamSegPie.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.fam_tlpFamSegPie.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.fam_tlpFamSegPie.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.fam_tlpFamSegPie.Size = New System.Drawing.Size(216, 161)
        Me.fam_tlpFamSegPie.TabIndex = 3
        '
        'fam_imgFamSegPie
        '
        Me.fam_imgFamSegPie.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.fam_imgFamSegPie.Cursor = System.Windows.Forms.Cursors.Hand
        Me.fam_imgFamSegPie.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_imgFamSegPie.Image = My.Resources.Resources.PieChart
        Me.fam_imgFamSegPie.Location = New System.Drawing.Point(3, 23)
        Me.fam_imgFamSegPie.Name = "fam_imgFamSegPie"
        Me.fam_imgFamSegPie.Size = New System.Drawing.Size(210, 100)
        Me.fam_imgFamSegPie.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.fam_imgFamSegPie.TabIndex = 0
        Me.fam_imgFamSegPie.TabStop = False
        '
        'fam_tlpMain
        '
        Me.fam_tlpMain.BackColor = System.Drawing.Color.WhiteSmoke
        Me.fam_tlpMain.ColumnCount = 4
        Me.fam_tlpMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.fam_tlpMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.fam_tlpMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.fam_tlpMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.fam_tlpMain.Controls.Add(Me.fam_tlpLegalStatus, 3, 1)
        Me.fam_tlpMain.Controls.Add(Me.fam_tlpTopEv, 1, 2)
        Me.fam_tlpMain.Controls.Add(Me.fam_tlpFamSegPie, 1, 1)
        Me.fam_tlpMain.Controls.Add(Me.fam_tlpPatYear, 2, 0)
        Me.fam_tlpMain.Controls.Add(Me.fam_tlpFamSeg, 2, 1)
        Me.fam_tlpMain.Controls.Add(Me.fam_tlpCntrPie, 1, 0)
        Me.fam_tlpMain.Controls.Add(Me.fam_tlpAppYear, 3, 0)
        Me.fam_tlpMain.Controls.Add(Me.fam_tlpCntrYear, 0, 0)
        Me.fam_tlpMain.Controls.Add(Me.fam_tlpFamSegYear, 0, 1)
        Me.fam_tlpMain.Controls.Add(Me.fam_tlpTopEvYr, 0, 2)
        Me.fam_tlpMain.Controls.Add(Me.fam_tlpTopClassYear, 2, 2)
        Me.fam_tlpMain.Controls.Add(Me.fam_tlpTopClass, 3, 2)
        Me.fam_tlpMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_tlpMain.Location = New System.Drawing.Point(3, 3)
        Me.fam_tlpMain.Name = "fam_tlpMain"
        Me.fam_tlpMain.RowCount = 3
        Me.fam_tlpMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33444!))
        Me.fam_tlpMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33444!))
        Me.fam_tlpMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33112!))
        Me.fam_tlpMain.Size = New System.Drawing.Size(890, 503)
        Me.fam_tlpMain.TabIndex = 24
        '
        'fam_tlpLegalStatus
        '
        Me.fam_tlpLegalStatus.ColumnCount = 1
        Me.fam_tlpLegalStatus.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.fam_tlpLegalStatus.Controls.Add(Me.fam_lblRs, 0, 0)
        Me.fam_tlpLegalStatus.Controls.Add(Me.fam_imgTopRs, 0, 1)
        Me.fam_tlpLegalStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_tlpLegalStatus.Location = New System.Drawing.Point(669, 170)
        Me.fam_tlpLegalStatus.Name = "fam_tlpLegalStatus"
        Me.fam_tlpLegalStatus.RowCount = 3
        Me.fam_tlpLegalStatus.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.fam_tlpLegalStatus.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.fam_tlpLegalStatus.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.fam_tlpLegalStatus.Size = New System.Drawing.Size(218, 161)
        Me.fam_tlpLegalStatus.TabIndex = 0
        '
        'fam_imgTopRs
        '
        Me.fam_imgTopRs.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.fam_imgTopRs.Cursor = System.Windows.Forms.Cursors.Hand
        Me.fam_imgTopRs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_imgTopRs.Image = My.Resources.Resources.RsPie
        Me.fam_imgTopRs.Location = New System.Drawing.Point(3, 23)
        Me.fam_imgTopRs.Name = "fam_imgTopRs"
        Me.fam_imgTopRs.Size = New System.Drawing.Size(212, 100)
        Me.fam_imgTopRs.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.fam_imgTopRs.TabIndex = 1
        Me.fam_imgTopRs.TabStop = False
        '
        'fam_tlpTopEv
        '
        Me.fam_tlpTopEv.ColumnCount = 1
        Me.fam_tlpTopEv.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.fam_tlpTopEv.Controls.Add(Me.fam_imgTopEv, 0, 1)
        Me.fam_tlpTopEv.Controls.Add(Me.fam_lblTopEv, 0, 0)
        Me.fam_tlpTopEv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_tlpTopEv.Location = New System.Drawing.Point(225, 337)
        Me.fam_tlpTopEv.Name = "fam_tlpTopEv"
        Me.fam_tlpTopEv.RowCount = 3
        Me.fam_tlpTopEv.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.fam_tlpTopEv.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.fam_tlpTopEv.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.fam_tlpTopEv.Size = New System.Drawing.Size(216, 163)
        Me.fam_tlpTopEv.TabIndex = 3
        '
        'fam_imgTopEv
        '
        Me.fam_imgTopEv.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.fam_imgTopEv.Cursor = System.Windows.Forms.Cursors.Hand
        Me.fam_imgTopEv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_imgTopEv.Image = My.Resources.Resources.EvaluationPie
        Me.fam_imgTopEv.Location = New System.Drawing.Point(3, 23)
        Me.fam_imgTopEv.Name = "fam_imgTopEv"
        Me.fam_imgTopEv.Size = New System.Drawing.Size(210, 102)
        Me.fam_imgTopEv.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.fam_imgTopEv.TabIndex = 1
        Me.fam_imgTopEv.TabStop = False
        '
        'fam_tlpPatYear
        '
        Me.fam_tlpPatYear.ColumnCount = 1
        Me.fam_tlpPatYear.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.fam_tlpPatYear.Controls.Add(Me.fam_lblPatYear, 0, 0)
        Me.fam_tlpPatYear.Controls.Add(Me.fam_imgPatYear, 0, 1)
        Me.fam_tlpPatYear.Controls.Add(Me.fam_tlpNudPatentsPerYr, 0, 2)
        Me.fam_tlpPatYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_tlpPatYear.Location = New System.Drawing.Point(447, 3)
        Me.fam_tlpPatYear.Name = "fam_tlpPatYear"
        Me.fam_tlpPatYear.RowCount = 3
        Me.fam_tlpPatYear.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.fam_tlpPatYear.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.fam_tlpPatYear.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.fam_tlpPatYear.Size = New System.Drawing.Size(216, 161)
        Me.fam_tlpPatYear.TabIndex = 1
        '
        'fam_imgPatYear
        '
        Me.fam_imgPatYear.BackColor = System.Drawing.Color.WhiteSmoke
        Me.fam_imgPatYear.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.fam_imgPatYear.Cursor = System.Windows.Forms.Cursors.Hand
        Me.fam_imgPatYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_imgPatYear.Image = My.Resources.Resources.PatPerYear
        Me.fam_imgPatYear.Location = New System.Drawing.Point(3, 23)
        Me.fam_imgPatYear.Name = "fam_imgPatYear"
        Me.fam_imgPatYear.Size = New System.Drawing.Size(210, 95)
        Me.fam_imgPatYear.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.fam_imgPatYear.TabIndex = 24
        Me.fam_imgPatYear.TabStop = False
        '
        'fam_tlpNudPatentsPerYr
        '
        Me.fam_tlpNudPatentsPerYr.AutoSize = True
        Me.fam_tlpNudPatentsPerYr.ColumnCount = 3
        Me.fam_tlpNudPatentsPerYr.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.fam_tlpNudPatentsPerYr.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.fam_tlpNudPatentsPerYr.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.fam_tlpNudPatentsPerYr.Controls.Add(Me.fam_nudToPatYear, 2, 0)
        Me.fam_tlpNudPatentsPerYr.Controls.Add(Me.fam_nudFromPatYear, 0, 0)
        Me.fam_tlpNudPatentsPerYr.Controls.Add(Me.fam_lblToPatPrYr, 1, 0)
        Me.fam_tlpNudPatentsPerYr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_tlpNudPatentsPerYr.Location = New System.Drawing.Point(3, 124)
        Me.fam_tlpNudPatentsPerYr.Name = "fam_tlpNudPatentsPerYr"
        Me.fam_tlpNudPatentsPerYr.RowCount = 1
        Me.fam_tlpNudPatentsPerYr.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.fam_tlpNudPatentsPerYr.Size = New System.Drawing.Size(210, 34)
        Me.fam_tlpNudPatentsPerYr.TabIndex = 24
        '
        'fam_nudToPatYear
        '
        Me.fam_nudToPatYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_nudToPatYear.Location = New System.Drawing.Point(129, 3)
        Me.fam_nudToPatYear.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.fam_nudToPatYear.Minimum = New Decimal(New Integer() {1600, 0, 0, 0})
        Me.fam_nudToPatYear.Name = "fam_nudToPatYear"
        Me.fam_nudToPatYear.Size = New System.Drawing.Size(78, 28)
        Me.fam_nudToPatYear.TabIndex = 16
        Me.fam_nudToPatYear.Value = New Decimal(New Integer() {1900, 0, 0, 0})
        '
        'fam_nudFromPatYear
        '
        Me.fam_nudFromPatYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_nudFromPatYear.Location = New System.Drawing.Point(3, 3)
        Me.fam_nudFromPatYear.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.fam_nudFromPatYear.Minimum = New Decimal(New Integer() {1600, 0, 0, 0})
        Me.fam_nudFromPatYear.Name = "fam_nudFromPatYear"
        Me.fam_nudFromPatYear.Size = New System.Drawing.Size(78, 28)
        Me.fam_nudFromPatYear.TabIndex = 15
        Me.fam_nudFromPatYear.Value = New Decimal(New Integer() {1900, 0, 0, 0})
        '
        'fam_tlpFamSeg
        '
        Me.fam_tlpFamSeg.ColumnCount = 1
        Me.fam_tlpFamSeg.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.fam_tlpFamSeg.Controls.Add(Me.fam_lblFamSeg, 0, 0)
        Me.fam_tlpFamSeg.Controls.Add(Me.fam_imgFamSeg, 0, 1)
        Me.fam_tlpFamSeg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_tlpFamSeg.Location = New System.Drawing.Point(447, 170)
        Me.fam_tlpFamSeg.Name = "fam_tlpFamSeg"
        Me.fam_tlpFamSeg.RowCount = 3
        Me.fam_tlpFamSeg.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.fam_tlpFamSeg.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.fam_tlpFamSeg.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.fam_tlpFamSeg.Size = New System.Drawing.Size(216, 161)
        Me.fam_tlpFamSeg.TabIndex = 2
        '
        'fam_imgFamSeg
        '
        Me.fam_imgFamSeg.BackColor = System.Drawing.Color.WhiteSmoke
        Me.fam_imgFamSeg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.fam_imgFamSeg.Cursor = System.Windows.Forms.Cursors.Hand
        Me.fam_imgFamSeg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_imgFamSeg.Image = My.Resources.Resources.FamsPerSeg
        Me.fam_imgFamSeg.Location = New System.Drawing.Point(3, 23)
        Me.fam_imgFamSeg.Name = "fam_imgFamSeg"
        Me.fam_imgFamSeg.Size = New System.Drawing.Size(210, 100)
        Me.fam_imgFamSeg.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.fam_imgFamSeg.TabIndex = 24
        Me.fam_imgFamSeg.TabStop = False
        '
        'fam_tlpCntrPie
        '
        Me.fam_tlpCntrPie.ColumnCount = 1
        Me.fam_tlpCntrPie.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.fam_tlpCntrPie.Controls.Add(Me.fam_comboCountrys, 0, 1)
        Me.fam_tlpCntrPie.Controls.Add(Me.fam_lblCtrPie, 0, 0)
        Me.fam_tlpCntrPie.Controls.Add(Me.fam_imgCntrCake, 0, 2)
        Me.fam_tlpCntrPie.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_tlpCntrPie.Location = New System.Drawing.Point(225, 3)
        Me.fam_tlpCntrPie.Name = "fam_tlpCntrPie"
        Me.fam_tlpCntrPie.RowCount = 4
        Me.fam_tlpCntrPie.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.fam_tlpCntrPie.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.fam_tlpCntrPie.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.fam_tlpCntrPie.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.fam_tlpCntrPie.Size = New System.Drawing.Size(216, 161)
        Me.fam_tlpCntrPie.TabIndex = 4
        '
        'fam_comboCountrys
        '
        Me.fam_comboCountrys.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_comboCountrys.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.fam_comboCountrys.FormattingEnabled = True
        Me.fam_comboCountrys.Location = New System.Drawing.Point(3, 23)
        Me.fam_comboCountrys.Name = "fam_comboCountrys"
        Me.fam_comboCountrys.Size = New System.Drawing.Size(210, 28)
        Me.fam_comboCountrys.TabIndex = 0
        '
        'fam_imgCntrCake
        '
        Me.fam_imgCntrCake.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.fam_imgCntrCake.Cursor = System.Windows.Forms.Cursors.Hand
        Me.fam_imgCntrCake.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_imgCntrCake.Image = My.Resources.Resources.PieChart
        Me.fam_imgCntrCake.Location = New System.Drawing.Point(3, 57)
        Me.fam_imgCntrCake.Name = "fam_imgCntrCake"
        Me.fam_imgCntrCake.Size = New System.Drawing.Size(210, 66)
        Me.fam_imgCntrCake.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.fam_imgCntrCake.TabIndex = 2
        Me.fam_imgCntrCake.TabStop = False
        '
        'fam_tlpAppYear
        '
        Me.fam_tlpAppYear.ColumnCount = 1
        Me.fam_tlpAppYear.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.fam_tlpAppYear.Controls.Add(Me.fam_lblAppYear, 0, 0)
        Me.fam_tlpAppYear.Controls.Add(Me.fam_imgAppYear, 0, 2)
        Me.fam_tlpAppYear.Controls.Add(Me.fam_tlpNudAppPerYear, 0, 3)
        Me.fam_tlpAppYear.Controls.Add(Me.fam_comboApplicantsPerYear, 0, 1)
        Me.fam_tlpAppYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_tlpAppYear.Location = New System.Drawing.Point(669, 3)
        Me.fam_tlpAppYear.Name = "fam_tlpAppYear"
        Me.fam_tlpAppYear.RowCount = 4
        Me.fam_tlpAppYear.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.fam_tlpAppYear.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.fam_tlpAppYear.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.fam_tlpAppYear.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.fam_tlpAppYear.Size = New System.Drawing.Size(218, 161)
        Me.fam_tlpAppYear.TabIndex = 2
        '
        'fam_imgAppYear
        '
        Me.fam_imgAppYear.BackColor = System.Drawing.Color.WhiteSmoke
        Me.fam_imgAppYear.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.fam_imgAppYear.Cursor = System.Windows.Forms.Cursors.Hand
        Me.fam_imgAppYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_imgAppYear.Image = My.Resources.Resources.ApplicantPerYear
        Me.fam_imgAppYear.Location = New System.Drawing.Point(3, 57)
        Me.fam_imgAppYear.Name = "fam_imgAppYear"
        Me.fam_imgAppYear.Size = New System.Drawing.Size(212, 61)
        Me.fam_imgAppYear.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.fam_imgAppYear.TabIndex = 24
        Me.fam_imgAppYear.TabStop = False
        '
        'fam_tlpNudAppPerYear
        '
        Me.fam_tlpNudAppPerYear.AutoSize = True
        Me.fam_tlpNudAppPerYear.ColumnCount = 3
        Me.fam_tlpNudAppPerYear.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.fam_tlpNudAppPerYear.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.fam_tlpNudAppPerYear.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.fam_tlpNudAppPerYear.Controls.Add(Me.fam_nudToAppYear, 2, 0)
        Me.fam_tlpNudAppPerYear.Controls.Add(Me.fam_nudFromAppYear, 0, 0)
        Me.fam_tlpNudAppPerYear.Controls.Add(Me.fam_lblToApp, 1, 0)
        Me.fam_tlpNudAppPerYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_tlpNudAppPerYear.Location = New System.Drawing.Point(3, 124)
        Me.fam_tlpNudAppPerYear.Name = "fam_tlpNudAppPerYear"
        Me.fam_tlpNudAppPerYear.RowCount = 1
        Me.fam_tlpNudAppPerYear.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.fam_tlpNudAppPerYear.Size = New System.Drawing.Size(212, 34)
        Me.fam_tlpNudAppPerYear.TabIndex = 24
        '
        'fam_nudToAppYear
        '
        Me.fam_nudToAppYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_nudToAppYear.Location = New System.Drawing.Point(129, 3)
        Me.fam_nudToAppYear.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.fam_nudToAppYear.Minimum = New Decimal(New Integer() {1600, 0, 0, 0})
        Me.fam_nudToAppYear.Name = "fam_nudToAppYear"
        Me.fam_nudToAppYear.Size = New System.Drawing.Size(80, 28)
        Me.fam_nudToAppYear.TabIndex = 16
        Me.fam_nudToAppYear.Value = New Decimal(New Integer() {1900, 0, 0, 0})
        '
        'fam_nudFromAppYear
        '
        Me.fam_nudFromAppYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_nudFromAppYear.Location = New System.Drawing.Point(3, 3)
        Me.fam_nudFromAppYear.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.fam_nudFromAppYear.Minimum = New Decimal(New Integer() {1600, 0, 0, 0})
        Me.fam_nudFromAppYear.Name = "fam_nudFromAppYear"
        Me.fam_nudFromAppYear.Size = New System.Drawing.Size(78, 28)
        Me.fam_nudFromAppYear.TabIndex = 15
        Me.fam_nudFromAppYear.Value = New Decimal(New Integer() {1900, 0, 0, 0})
        '
        'fam_comboApplicantsPerYear
        '
        Me.fam_comboApplicantsPerYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_comboApplicantsPerYear.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.fam_comboApplicantsPerYear.FormattingEnabled = True
        Me.fam_comboApplicantsPerYear.Location = New System.Drawing.Point(3, 23)
        Me.fam_comboApplicantsPerYear.Name = "fam_comboApplicantsPerYear"
        Me.fam_comboApplicantsPerYear.Size = New System.Drawing.Size(212, 28)
        Me.fam_comboApplicantsPerYear.TabIndex = 25
        '
        'fam_tlpTopEvYr
        '
        Me.fam_tlpTopEvYr.ColumnCount = 1
        Me.fam_tlpTopEvYr.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.fam_tlpTopEvYr.Controls.Add(Me.fam_tlpNudEvPerYr, 0, 2)
        Me.fam_tlpTopEvYr.Controls.Add(Me.fam_imgTopEvPerYear, 0, 1)
        Me.fam_tlpTopEvYr.Controls.Add(Me.fam_lblTopEvPerYear, 0, 0)
        Me.fam_tlpTopEvYr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_tlpTopEvYr.Location = New System.Drawing.Point(3, 337)
        Me.fam_tlpTopEvYr.Name = "fam_tlpTopEvYr"
        Me.fam_tlpTopEvYr.RowCount = 3
        Me.fam_tlpTopEvYr.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.fam_tlpTopEvYr.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.fam_tlpTopEvYr.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.fam_tlpTopEvYr.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.fam_tlpTopEvYr.Size = New System.Drawing.Size(216, 163)
        Me.fam_tlpTopEvYr.TabIndex = 4
        '
        'fam_tlpNudEvPerYr
        '
        Me.fam_tlpNudEvPerYr.AutoSize = True
        Me.fam_tlpNudEvPerYr.ColumnCount = 3
        Me.fam_tlpNudEvPerYr.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.fam_tlpNudEvPerYr.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.fam_tlpNudEvPerYr.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.fam_tlpNudEvPerYr.Controls.Add(Me.fam_nudToEvYear, 2, 0)
        Me.fam_tlpNudEvPerYr.Controls.Add(Me.fam_nudFromEvYear, 0, 0)
        Me.fam_tlpNudEvPerYr.Controls.Add(Me.fam_lblToEv, 1, 0)
        Me.fam_tlpNudEvPerYr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_tlpNudEvPerYr.Location = New System.Drawing.Point(3, 126)
        Me.fam_tlpNudEvPerYr.Name = "fam_tlpNudEvPerYr"
        Me.fam_tlpNudEvPerYr.RowCount = 1
        Me.fam_tlpNudEvPerYr.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.fam_tlpNudEvPerYr.Size = New System.Drawing.Size(210, 34)
        Me.fam_tlpNudEvPerYr.TabIndex = 25
        '
        'fam_nudToEvYear
        '
        Me.fam_nudToEvYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_nudToEvYear.Location = New System.Drawing.Point(129, 3)
        Me.fam_nudToEvYear.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.fam_nudToEvYear.Minimum = New Decimal(New Integer() {1600, 0, 0, 0})
        Me.fam_nudToEvYear.Name = "fam_nudToEvYear"
        Me.fam_nudToEvYear.Size = New System.Drawing.Size(78, 28)
        Me.fam_nudToEvYear.TabIndex = 16
        Me.fam_nudToEvYear.Value = New Decimal(New Integer() {1900, 0, 0, 0})
        '
        'fam_nudFromEvYear
        '
        Me.fam_nudFromEvYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_nudFromEvYear.Location = New System.Drawing.Point(3, 3)
        Me.fam_nudFromEvYear.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.fam_nudFromEvYear.Minimum = New Decimal(New Integer() {1600, 0, 0, 0})
        Me.fam_nudFromEvYear.Name = "fam_nudFromEvYear"
        Me.fam_nudFromEvYear.Size = New System.Drawing.Size(78, 28)
        Me.fam_nudFromEvYear.TabIndex = 15
        Me.fam_nudFromEvYear.Value = New Decimal(New Integer() {1900, 0, 0, 0})
        '
        'fam_imgTopEvPerYear
        '
        Me.fam_imgTopEvPerYear.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.fam_imgTopEvPerYear.Cursor = System.Windows.Forms.Cursors.Hand
        Me.fam_imgTopEvPerYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_imgTopEvPerYear.Image = My.Resources.Resources.ApplicantPerYear
        Me.fam_imgTopEvPerYear.InitialImage = Nothing
        Me.fam_imgTopEvPerYear.Location = New System.Drawing.Point(3, 23)
        Me.fam_imgTopEvPerYear.Name = "fam_imgTopEvPerYear"
        Me.fam_imgTopEvPerYear.Size = New System.Drawing.Size(210, 97)
        Me.fam_imgTopEvPerYear.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.fam_imgTopEvPerYear.TabIndex = 3
        Me.fam_imgTopEvPerYear.TabStop = False
        '
        'fam_tlpTopClassYear
        '
        Me.fam_tlpTopClassYear.ColumnCount = 1
        Me.fam_tlpTopClassYear.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.fam_tlpTopClassYear.Controls.Add(Me.fam_lblTopClassYear, 0, 0)
        Me.fam_tlpTopClassYear.Controls.Add(Me.fam_imgTopClassYear, 0, 2)
        Me.fam_tlpTopClassYear.Controls.Add(Me.fam_tlpNudTopClass, 0, 3)
        Me.fam_tlpTopClassYear.Controls.Add(Me.fam_comboTopClassYear, 0, 1)
        Me.fam_tlpTopClassYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_tlpTopClassYear.Location = New System.Drawing.Point(447, 337)
        Me.fam_tlpTopClassYear.Name = "fam_tlpTopClassYear"
        Me.fam_tlpTopClassYear.RowCount = 4
        Me.fam_tlpTopClassYear.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.fam_tlpTopClassYear.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.fam_tlpTopClassYear.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.fam_tlpTopClassYear.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.fam_tlpTopClassYear.Size = New System.Drawing.Size(216, 163)
        Me.fam_tlpTopClassYear.TabIndex = 5
        '
        'fam_imgTopClassYear
        '
        Me.fam_imgTopClassYear.BackColor = System.Drawing.Color.WhiteSmoke
        Me.fam_imgTopClassYear.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.fam_imgTopClassYear.Cursor = System.Windows.Forms.Cursors.Hand
        Me.fam_imgTopClassYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_imgTopClassYear.Image = My.Resources.Resources.CcPerYear
        Me.fam_imgTopClassYear.Location = New System.Drawing.Point(3, 57)
        Me.fam_imgTopClassYear.Name = "fam_imgTopClassYear"
        Me.fam_imgTopClassYear.Size = New System.Drawing.Size(210, 63)
        Me.fam_imgTopClassYear.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.fam_imgTopClassYear.TabIndex = 24
        Me.fam_imgTopClassYear.TabStop = False
        '
        'fam_tlpNudTopClass
        '
        Me.fam_tlpNudTopClass.AutoSize = True
        Me.fam_tlpNudTopClass.ColumnCount = 3
        Me.fam_tlpNudTopClass.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.fam_tlpNudTopClass.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.fam_tlpNudTopClass.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.fam_tlpNudTopClass.Controls.Add(Me.fam_nudToTopClassYear, 2, 0)
        Me.fam_tlpNudTopClass.Controls.Add(Me.fam_nudFromTopClassYear, 0, 0)
        Me.fam_tlpNudTopClass.Controls.Add(Me.fam_lblToTopClass, 1, 0)
        Me.fam_tlpNudTopClass.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_tlpNudTopClass.Location = New System.Drawing.Point(3, 126)
        Me.fam_tlpNudTopClass.Name = "fam_tlpNudTopClass"
        Me.fam_tlpNudTopClass.RowCount = 1
        Me.fam_tlpNudTopClass.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.fam_tlpNudTopClass.Size = New System.Drawing.Size(210, 34)
        Me.fam_tlpNudTopClass.TabIndex = 24
        '
        'fam_nudToTopClassYear
        '
        Me.fam_nudToTopClassYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_nudToTopClassYear.Location = New System.Drawing.Point(129, 3)
        Me.fam_nudToTopClassYear.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.fam_nudToTopClassYear.Minimum = New Decimal(New Integer() {1600, 0, 0, 0})
        Me.fam_nudToTopClassYear.Name = "fam_nudToTopClassYear"
        Me.fam_nudToTopClassYear.Size = New System.Drawing.Size(78, 28)
        Me.fam_nudToTopClassYear.TabIndex = 16
        Me.fam_nudToTopClassYear.Value = New Decimal(New Integer() {1900, 0, 0, 0})
        '
        'fam_nudFromTopClassYear
        '
        Me.fam_nudFromTopClassYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_nudFromTopClassYear.Location = New System.Drawing.Point(3, 3)
        Me.fam_nudFromTopClassYear.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.fam_nudFromTopClassYear.Minimum = New Decimal(New Integer() {1600, 0, 0, 0})
        Me.fam_nudFromTopClassYear.Name = "fam_nudFromTopClassYear"
        Me.fam_nudFromTopClassYear.Size = New System.Drawing.Size(78, 28)
        Me.fam_nudFromTopClassYear.TabIndex = 15
        Me.fam_nudFromTopClassYear.Value = New Decimal(New Integer() {1900, 0, 0, 0})
        '
        'fam_comboTopClassYear
        '
        Me.fam_comboTopClassYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_comboTopClassYear.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.fam_comboTopClassYear.FormattingEnabled = True
        Me.fam_comboTopClassYear.Location = New System.Drawing.Point(3, 23)
        Me.fam_comboTopClassYear.Name = "fam_comboTopClassYear"
        Me.fam_comboTopClassYear.Size = New System.Drawing.Size(210, 28)
        Me.fam_comboTopClassYear.TabIndex = 25
        '
        'fam_tlpTopClass
        '
        Me.fam_tlpTopClass.ColumnCount = 1
        Me.fam_tlpTopClass.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.fam_tlpTopClass.Controls.Add(Me.fam_lblTopCls, 0, 0)
        Me.fam_tlpTopClass.Controls.Add(Me.fam_ComboTopClass, 0, 1)
        Me.fam_tlpTopClass.Controls.Add(Me.fam_imgTopClass, 0, 2)
        Me.fam_tlpTopClass.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_tlpTopClass.Location = New System.Drawing.Point(669, 337)
        Me.fam_tlpTopClass.Name = "fam_tlpTopClass"
        Me.fam_tlpTopClass.RowCount = 4
        Me.fam_tlpTopClass.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.fam_tlpTopClass.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.fam_tlpTopClass.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.fam_tlpTopClass.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.fam_tlpTopClass.Size = New System.Drawing.Size(218, 163)
        Me.fam_tlpTopClass.TabIndex = 6
        '
        'fam_ComboTopClass
        '
        Me.fam_ComboTopClass.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_ComboTopClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.fam_ComboTopClass.FormattingEnabled = True
        Me.fam_ComboTopClass.Location = New System.Drawing.Point(3, 23)
        Me.fam_ComboTopClass.Name = "fam_ComboTopClass"
        Me.fam_ComboTopClass.Size = New System.Drawing.Size(212, 28)
        Me.fam_ComboTopClass.TabIndex = 26
        '
        'fam_imgTopClass
        '
        Me.fam_imgTopClass.BackColor = System.Drawing.Color.WhiteSmoke
        Me.fam_imgTopClass.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.fam_imgTopClass.Cursor = System.Windows.Forms.Cursors.Hand
        Me.fam_imgTopClass.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fam_imgTopClass.Image = My.Resources.Resources.PatPerYear
        Me.fam_imgTopClass.Location = New System.Drawing.Point(3, 57)
        Me.fam_imgTopClass.Name = "fam_imgTopClass"
        Me.fam_imgTopClass.Size = New System.Drawing.Size(212, 68)
        Me.fam_imgTopClass.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.fam_imgTopClass.TabIndex = 27
        Me.fam_imgTopClass.TabStop = False
        '
        'panlSeperatorLineBottom
        '
        Me.panlSeperatorLineBottom.BackColor = System.Drawing.Color.DimGray
        Me.panlSeperatorLineBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panlSeperatorLineBottom.Location = New System.Drawing.Point(3, 625)
        Me.panlSeperatorLineBottom.Name = "panlSeperatorLineBottom"
        Me.panlSeperatorLineBottom.Size = New System.Drawing.Size(904, 2)
        Me.panlSeperatorLineBottom.TabIndex = 30
        '
        'tlpTopOptions
        '
        Me.tlpTopOptions.BackColor = System.Drawing.SystemColors.Control
        Me.tlpTopOptions.ColumnCount = 6
        Me.tlpTopOptions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpTopOptions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpTopOptions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpTopOptions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.0!))
        Me.tlpTopOptions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 27.0!))
        Me.tlpTopOptions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.tlpTopOptions.Controls.Add(Me.optRead, 0, 1)
        Me.tlpTopOptions.Controls.Add(Me.optNotRel, 1, 1)
        Me.tlpTopOptions.Controls.Add(Me.optUnread, 2, 1)
        Me.tlpTopOptions.Controls.Add(Me.optAll, 0, 0)
        Me.tlpTopOptions.Controls.Add(Me.optSelected, 1, 0)
        Me.tlpTopOptions.Controls.Add(Me.optDisplayed, 2, 0)
        Me.tlpTopOptions.Controls.Add(Me.btnHelp, 5, 0)
        Me.tlpTopOptions.Controls.Add(Me.comboDate, 4, 0)
        Me.tlpTopOptions.Controls.Add(Me.lblDate, 3, 0)
        Me.tlpTopOptions.Controls.Add(Me.btnOpen, 4, 1)
        Me.tlpTopOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpTopOptions.Location = New System.Drawing.Point(3, 3)
        Me.tlpTopOptions.Name = "tlpTopOptions"
        Me.tlpTopOptions.RowCount = 2
        Me.tlpTopOptions.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tlpTopOptions.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpTopOptions.Size = New System.Drawing.Size(904, 60)
        Me.tlpTopOptions.TabIndex = 1
        '
        'comboDate
        '
        Me.comboDate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.comboDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboDate.FormattingEnabled = True
        Me.comboDate.Location = New System.Drawing.Point(615, 3)
        Me.comboDate.Name = "comboDate"
        Me.comboDate.Size = New System.Drawing.Size(238, 28)
        Me.comboDate.TabIndex = 26
        '
        'tabCtrl
        '
        Me.tabCtrl.Controls.Add(Me.tabPgFam)
        Me.tabCtrl.Controls.Add(Me.tabPgMem)
        Me.tabCtrl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabCtrl.Location = New System.Drawing.Point(3, 77)
        Me.tabCtrl.Name = "tabCtrl"
        Me.tabCtrl.SelectedIndex = 0
        Me.tabCtrl.Size = New System.Drawing.Size(904, 542)
        Me.tabCtrl.TabIndex = 25
        '
        'tabPgFam
        '
        Me.tabPgFam.BackColor = System.Drawing.SystemColors.Control
        Me.tabPgFam.Controls.Add(Me.fam_tlpMain)
        Me.tabPgFam.Location = New System.Drawing.Point(4, 29)
        Me.tabPgFam.Name = "tabPgFam"
        Me.tabPgFam.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPgFam.Size = New System.Drawing.Size(896, 509)
        Me.tabPgFam.TabIndex = 0
        Me.tabPgFam.Text = "Familienbasiert"
        '
        'tabPgMem
        '
        Me.tabPgMem.BackColor = System.Drawing.SystemColors.Control
        Me.tabPgMem.Controls.Add(Me.mem_tlpMain)
        Me.tabPgMem.Location = New System.Drawing.Point(4, 29)
        Me.tabPgMem.Name = "tabPgMem"
        Me.tabPgMem.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPgMem.Size = New System.Drawing.Size(896, 509)
        Me.tabPgMem.TabIndex = 1
        Me.tabPgMem.Text = "Patentbasiert"
        '
        'mem_tlpMain
        '
        Me.mem_tlpMain.ColumnCount = 4
        Me.mem_tlpMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.mem_tlpMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.mem_tlpMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.mem_tlpMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.mem_tlpMain.Controls.Add(Me.mem_tlpCntrYear, 0, 0)
        Me.mem_tlpMain.Controls.Add(Me.mem_tlpCntrPie, 1, 0)
        Me.mem_tlpMain.Controls.Add(Me.mem_tlpPatYear, 2, 0)
        Me.mem_tlpMain.Controls.Add(Me.mem_tlpAppYear, 3, 0)
        Me.mem_tlpMain.Controls.Add(Me.mem_tlpLegalStatus, 0, 1)
        Me.mem_tlpMain.Controls.Add(Me.mem_tlpTopClassYear, 1, 1)
        Me.mem_tlpMain.Controls.Add(Me.mem_tlpTopClass, 2, 1)
        Me.mem_tlpMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_tlpMain.Location = New System.Drawing.Point(3, 3)
        Me.mem_tlpMain.Name = "mem_tlpMain"
        Me.mem_tlpMain.RowCount = 3
        Me.mem_tlpMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.mem_tlpMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.mem_tlpMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.mem_tlpMain.Size = New System.Drawing.Size(890, 503)
        Me.mem_tlpMain.TabIndex = 0
        '
        'mem_tlpCntrYear
        '
        Me.mem_tlpCntrYear.ColumnCount = 1
        Me.mem_tlpCntrYear.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.mem_tlpCntrYear.Controls.Add(Me.mem_tlpNudCtrPerYr, 0, 3)
        Me.mem_tlpCntrYear.Controls.Add(Me.mem_imgCntrYear, 0, 2)
        Me.mem_tlpCntrYear.Controls.Add(Me.mem_comboCountrysPerYear, 0, 1)
        Me.mem_tlpCntrYear.Controls.Add(Me.mem_lblCntrYear, 0, 0)
        Me.mem_tlpCntrYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_tlpCntrYear.Location = New System.Drawing.Point(3, 3)
        Me.mem_tlpCntrYear.Name = "mem_tlpCntrYear"
        Me.mem_tlpCntrYear.RowCount = 4
        Me.mem_tlpCntrYear.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.mem_tlpCntrYear.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.mem_tlpCntrYear.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.mem_tlpCntrYear.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.mem_tlpCntrYear.Size = New System.Drawing.Size(216, 161)
        Me.mem_tlpCntrYear.TabIndex = 0
        '
        'mem_tlpNudCtrPerYr
        '
        Me.mem_tlpNudCtrPerYr.AutoSize = True
        Me.mem_tlpNudCtrPerYr.ColumnCount = 3
        Me.mem_tlpNudCtrPerYr.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.mem_tlpNudCtrPerYr.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.mem_tlpNudCtrPerYr.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.mem_tlpNudCtrPerYr.Controls.Add(Me.mem_nudToCntrYear, 2, 0)
        Me.mem_tlpNudCtrPerYr.Controls.Add(Me.mem_nudFromCntrYear, 0, 0)
        Me.mem_tlpNudCtrPerYr.Controls.Add(Me.mem_lblToCtrPrYr, 1, 0)
        Me.mem_tlpNudCtrPerYr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_tlpNudCtrPerYr.Location = New System.Drawing.Point(3, 124)
        Me.mem_tlpNudCtrPerYr.Name = "mem_tlpNudCtrPerYr"
        Me.mem_tlpNudCtrPerYr.RowCount = 1
        Me.mem_tlpNudCtrPerYr.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.mem_tlpNudCtrPerYr.Size = New System.Drawing.Size(210, 34)
        Me.mem_tlpNudCtrPerYr.TabIndex = 28
        '
        'mem_nudToCntrYear
        '
        Me.mem_nudToCntrYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_nudToCntrYear.Location = New System.Drawing.Point(129, 3)
        Me.mem_nudToCntrYear.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.mem_nudToCntrYear.Minimum = New Decimal(New Integer() {1600, 0, 0, 0})
        Me.mem_nudToCntrYear.Name = "mem_nudToCntrYear"
        Me.mem_nudToCntrYear.Size = New System.Drawing.Size(78, 28)
        Me.mem_nudToCntrYear.TabIndex = 16
        Me.mem_nudToCntrYear.Value = New Decimal(New Integer() {1900, 0, 0, 0})
        '
        'mem_nudFromCntrYear
        '
        Me.mem_nudFromCntrYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_nudFromCntrYear.Location = New System.Drawing.Point(3, 3)
        Me.mem_nudFromCntrYear.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.mem_nudFromCntrYear.Minimum = New Decimal(New Integer() {1600, 0, 0, 0})
        Me.mem_nudFromCntrYear.Name = "mem_nudFromCntrYear"
        Me.mem_nudFromCntrYear.Size = New System.Drawing.Size(78, 28)
        Me.mem_nudFromCntrYear.TabIndex = 15
        Me.mem_nudFromCntrYear.Value = New Decimal(New Integer() {1900, 0, 0, 0})
        '
        'mem_imgCntrYear
        '
        Me.mem_imgCntrYear.BackColor = System.Drawing.Color.WhiteSmoke
        Me.mem_imgCntrYear.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mem_imgCntrYear.Cursor = System.Windows.Forms.Cursors.Hand
        Me.mem_imgCntrYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_imgCntrYear.Image = My.Resources.Resources.CcPerYear
        Me.mem_imgCntrYear.Location = New System.Drawing.Point(3, 57)
        Me.mem_imgCntrYear.Name = "mem_imgCntrYear"
        Me.mem_imgCntrYear.Size = New System.Drawing.Size(210, 61)
        Me.mem_imgCntrYear.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.mem_imgCntrYear.TabIndex = 27
        Me.mem_imgCntrYear.TabStop = False
        '
        'mem_comboCountrysPerYear
        '
        Me.mem_comboCountrysPerYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_comboCountrysPerYear.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.mem_comboCountrysPerYear.FormattingEnabled = True
        Me.mem_comboCountrysPerYear.Location = New System.Drawing.Point(3, 23)
        Me.mem_comboCountrysPerYear.Name = "mem_comboCountrysPerYear"
        Me.mem_comboCountrysPerYear.Size = New System.Drawing.Size(210, 28)
        Me.mem_comboCountrysPerYear.TabIndex = 26
        '
        'mem_tlpCntrPie
        '
        Me.mem_tlpCntrPie.ColumnCount = 1
        Me.mem_tlpCntrPie.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.mem_tlpCntrPie.Controls.Add(Me.mem_comboCountrys, 0, 1)
        Me.mem_tlpCntrPie.Controls.Add(Me.mem_lblCtrPie, 0, 0)
        Me.mem_tlpCntrPie.Controls.Add(Me.mem_imgCntrCake, 0, 2)
        Me.mem_tlpCntrPie.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_tlpCntrPie.Location = New System.Drawing.Point(225, 3)
        Me.mem_tlpCntrPie.Name = "mem_tlpCntrPie"
        Me.mem_tlpCntrPie.RowCount = 4
        Me.mem_tlpCntrPie.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.mem_tlpCntrPie.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.mem_tlpCntrPie.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.mem_tlpCntrPie.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.mem_tlpCntrPie.Size = New System.Drawing.Size(216, 161)
        Me.mem_tlpCntrPie.TabIndex = 5
        '
        'mem_comboCountrys
        '
        Me.mem_comboCountrys.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_comboCountrys.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.mem_comboCountrys.FormattingEnabled = True
        Me.mem_comboCountrys.Location = New System.Drawing.Point(3, 23)
        Me.mem_comboCountrys.Name = "mem_comboCountrys"
        Me.mem_comboCountrys.Size = New System.Drawing.Size(210, 28)
        Me.mem_comboCountrys.TabIndex = 0
        '
        'mem_imgCntrCake
        '
        Me.mem_imgCntrCake.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mem_imgCntrCake.Cursor = System.Windows.Forms.Cursors.Hand
        Me.mem_imgCntrCake.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_imgCntrCake.Image = My.Resources.Resources.PieChart
        Me.mem_imgCntrCake.Location = New System.Drawing.Point(3, 57)
        Me.mem_imgCntrCake.Name = "mem_imgCntrCake"
        Me.mem_imgCntrCake.Size = New System.Drawing.Size(210, 66)
        Me.mem_imgCntrCake.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.mem_imgCntrCake.TabIndex = 2
        Me.mem_imgCntrCake.TabStop = False
        '
        'mem_tlpPatYear
        '
        Me.mem_tlpPatYear.ColumnCount = 1
        Me.mem_tlpPatYear.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.mem_tlpPatYear.Controls.Add(Me.mem_lblPatYear, 0, 0)
        Me.mem_tlpPatYear.Controls.Add(Me.mem_imgPatYear, 0, 1)
        Me.mem_tlpPatYear.Controls.Add(Me.mem_tlpNudPatentsPerYr, 0, 2)
        Me.mem_tlpPatYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_tlpPatYear.Location = New System.Drawing.Point(447, 3)
        Me.mem_tlpPatYear.Name = "mem_tlpPatYear"
        Me.mem_tlpPatYear.RowCount = 3
        Me.mem_tlpPatYear.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.mem_tlpPatYear.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.mem_tlpPatYear.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.mem_tlpPatYear.Size = New System.Drawing.Size(216, 161)
        Me.mem_tlpPatYear.TabIndex = 6
        '
        'mem_imgPatYear
        '
        Me.mem_imgPatYear.BackColor = System.Drawing.Color.WhiteSmoke
        Me.mem_imgPatYear.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mem_imgPatYear.Cursor = System.Windows.Forms.Cursors.Hand
        Me.mem_imgPatYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_imgPatYear.Image = My.Resources.Resources.PatPerYear
        Me.mem_imgPatYear.Location = New System.Drawing.Point(3, 23)
        Me.mem_imgPatYear.Name = "mem_imgPatYear"
        Me.mem_imgPatYear.Size = New System.Drawing.Size(210, 95)
        Me.mem_imgPatYear.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.mem_imgPatYear.TabIndex = 24
        Me.mem_imgPatYear.TabStop = False
        '
        'mem_tlpNudPatentsPerYr
        '
        Me.mem_tlpNudPatentsPerYr.AutoSize = True
        Me.mem_tlpNudPatentsPerYr.ColumnCount = 3
        Me.mem_tlpNudPatentsPerYr.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.mem_tlpNudPatentsPerYr.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.mem_tlpNudPatentsPerYr.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.mem_tlpNudPatentsPerYr.Controls.Add(Me.mem_nudToPatYear, 2, 0)
        Me.mem_tlpNudPatentsPerYr.Controls.Add(Me.mem_nudFromPatYear, 0, 0)
        Me.mem_tlpNudPatentsPerYr.Controls.Add(Me.mem_lblToPatPrYr, 1, 0)
        Me.mem_tlpNudPatentsPerYr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_tlpNudPatentsPerYr.Location = New System.Drawing.Point(3, 124)
        Me.mem_tlpNudPatentsPerYr.Name = "mem_tlpNudPatentsPerYr"
        Me.mem_tlpNudPatentsPerYr.RowCount = 1
        Me.mem_tlpNudPatentsPerYr.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.mem_tlpNudPatentsPerYr.Size = New System.Drawing.Size(210, 34)
        Me.mem_tlpNudPatentsPerYr.TabIndex = 24
        '
        'mem_nudToPatYear
        '
        Me.mem_nudToPatYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_nudToPatYear.Location = New System.Drawing.Point(129, 3)
        Me.mem_nudToPatYear.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.mem_nudToPatYear.Minimum = New Decimal(New Integer() {1600, 0, 0, 0})
        Me.mem_nudToPatYear.Name = "mem_nudToPatYear"
        Me.mem_nudToPatYear.Size = New System.Drawing.Size(78, 28)
        Me.mem_nudToPatYear.TabIndex = 16
        Me.mem_nudToPatYear.Value = New Decimal(New Integer() {1900, 0, 0, 0})
        '
        'mem_nudFromPatYear
        '
        Me.mem_nudFromPatYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_nudFromPatYear.Location = New System.Drawing.Point(3, 3)
        Me.mem_nudFromPatYear.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.mem_nudFromPatYear.Minimum = New Decimal(New Integer() {1600, 0, 0, 0})
        Me.mem_nudFromPatYear.Name = "mem_nudFromPatYear"
        Me.mem_nudFromPatYear.Size = New System.Drawing.Size(78, 28)
        Me.mem_nudFromPatYear.TabIndex = 15
        Me.mem_nudFromPatYear.Value = New Decimal(New Integer() {1900, 0, 0, 0})
        '
        'mem_tlpAppYear
        '
        Me.mem_tlpAppYear.ColumnCount = 1
        Me.mem_tlpAppYear.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.mem_tlpAppYear.Controls.Add(Me.mem_lblAppYear, 0, 0)
        Me.mem_tlpAppYear.Controls.Add(Me.mem_imgAppYear, 0, 2)
        Me.mem_tlpAppYear.Controls.Add(Me.mem_tlpNudAppPerYear, 0, 3)
        Me.mem_tlpAppYear.Controls.Add(Me.mem_comboApplicantsPerYear, 0, 1)
        Me.mem_tlpAppYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_tlpAppYear.Location = New System.Drawing.Point(669, 3)
        Me.mem_tlpAppYear.Name = "mem_tlpAppYear"
        Me.mem_tlpAppYear.RowCount = 4
        Me.mem_tlpAppYear.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.mem_tlpAppYear.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.mem_tlpAppYear.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.mem_tlpAppYear.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.mem_tlpAppYear.Size = New System.Drawing.Size(218, 161)
        Me.mem_tlpAppYear.TabIndex = 7
        '
        'mem_imgAppYear
        '
        Me.mem_imgAppYear.BackColor = System.Drawing.Color.WhiteSmoke
        Me.mem_imgAppYear.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mem_imgAppYear.Cursor = System.Windows.Forms.Cursors.Hand
        Me.mem_imgAppYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_imgAppYear.Image = My.Resources.Resources.ApplicantPerYear
        Me.mem_imgAppYear.Location = New System.Drawing.Point(3, 57)
        Me.mem_imgAppYear.Name = "mem_imgAppYear"
        Me.mem_imgAppYear.Size = New System.Drawing.Size(212, 61)
        Me.mem_imgAppYear.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.mem_imgAppYear.TabIndex = 24
        Me.mem_imgAppYear.TabStop = False
        '
        'mem_tlpNudAppPerYear
        '
        Me.mem_tlpNudAppPerYear.AutoSize = True
        Me.mem_tlpNudAppPerYear.ColumnCount = 3
        Me.mem_tlpNudAppPerYear.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.mem_tlpNudAppPerYear.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.mem_tlpNudAppPerYear.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.mem_tlpNudAppPerYear.Controls.Add(Me.mem_nudToAppYear, 2, 0)
        Me.mem_tlpNudAppPerYear.Controls.Add(Me.mem_nudFromAppYear, 0, 0)
        Me.mem_tlpNudAppPerYear.Controls.Add(Me.mem_lblToApp, 1, 0)
        Me.mem_tlpNudAppPerYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_tlpNudAppPerYear.Location = New System.Drawing.Point(3, 124)
        Me.mem_tlpNudAppPerYear.Name = "mem_tlpNudAppPerYear"
        Me.mem_tlpNudAppPerYear.RowCount = 1
        Me.mem_tlpNudAppPerYear.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.mem_tlpNudAppPerYear.Size = New System.Drawing.Size(212, 34)
        Me.mem_tlpNudAppPerYear.TabIndex = 24
        '
        'mem_nudToAppYear
        '
        Me.mem_nudToAppYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_nudToAppYear.Location = New System.Drawing.Point(129, 3)
        Me.mem_nudToAppYear.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.mem_nudToAppYear.Minimum = New Decimal(New Integer() {1600, 0, 0, 0})
        Me.mem_nudToAppYear.Name = "mem_nudToAppYear"
        Me.mem_nudToAppYear.Size = New System.Drawing.Size(80, 28)
        Me.mem_nudToAppYear.TabIndex = 16
        Me.mem_nudToAppYear.Value = New Decimal(New Integer() {1900, 0, 0, 0})
        '
        'mem_nudFromAppYear
        '
        Me.mem_nudFromAppYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_nudFromAppYear.Location = New System.Drawing.Point(3, 3)
        Me.mem_nudFromAppYear.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.mem_nudFromAppYear.Minimum = New Decimal(New Integer() {1600, 0, 0, 0})
        Me.mem_nudFromAppYear.Name = "mem_nudFromAppYear"
        Me.mem_nudFromAppYear.Size = New System.Drawing.Size(78, 28)
        Me.mem_nudFromAppYear.TabIndex = 15
        Me.mem_nudFromAppYear.Value = New Decimal(New Integer() {1900, 0, 0, 0})
        '
        'mem_comboApplicantsPerYear
        '
        Me.mem_comboApplicantsPerYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_comboApplicantsPerYear.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.mem_comboApplicantsPerYear.FormattingEnabled = True
        Me.mem_comboApplicantsPerYear.Location = New System.Drawing.Point(3, 23)
        Me.mem_comboApplicantsPerYear.Name = "mem_comboApplicantsPerYear"
        Me.mem_comboApplicantsPerYear.Size = New System.Drawing.Size(212, 28)
        Me.mem_comboApplicantsPerYear.TabIndex = 25
        '
        'mem_tlpLegalStatus
        '
        Me.mem_tlpLegalStatus.ColumnCount = 1
        Me.mem_tlpLegalStatus.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.mem_tlpLegalStatus.Controls.Add(Me.mem_lblRs, 0, 0)
        Me.mem_tlpLegalStatus.Controls.Add(Me.mem_imgTopRs, 0, 1)
        Me.mem_tlpLegalStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_tlpLegalStatus.Location = New System.Drawing.Point(3, 170)
        Me.mem_tlpLegalStatus.Name = "mem_tlpLegalStatus"
        Me.mem_tlpLegalStatus.RowCount = 3
        Me.mem_tlpLegalStatus.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.mem_tlpLegalStatus.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.mem_tlpLegalStatus.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.mem_tlpLegalStatus.Size = New System.Drawing.Size(216, 161)
        Me.mem_tlpLegalStatus.TabIndex = 8
        '
        'mem_imgTopRs
        '
        Me.mem_imgTopRs.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mem_imgTopRs.Cursor = System.Windows.Forms.Cursors.Hand
        Me.mem_imgTopRs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_imgTopRs.Image = My.Resources.Resources.RsPie
        Me.mem_imgTopRs.Location = New System.Drawing.Point(3, 23)
        Me.mem_imgTopRs.Name = "mem_imgTopRs"
        Me.mem_imgTopRs.Size = New System.Drawing.Size(210, 100)
        Me.mem_imgTopRs.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.mem_imgTopRs.TabIndex = 1
        Me.mem_imgTopRs.TabStop = False
        '
        'mem_tlpTopClassYear
        '
        Me.mem_tlpTopClassYear.ColumnCount = 1
        Me.mem_tlpTopClassYear.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.mem_tlpTopClassYear.Controls.Add(Me.mem_lblTopClassYear, 0, 0)
        Me.mem_tlpTopClassYear.Controls.Add(Me.mem_imgTopClassYear, 0, 2)
        Me.mem_tlpTopClassYear.Controls.Add(Me.mem_tlpNudTopClass, 0, 3)
        Me.mem_tlpTopClassYear.Controls.Add(Me.mem_comboTopClassYear, 0, 1)
        Me.mem_tlpTopClassYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_tlpTopClassYear.Location = New System.Drawing.Point(225, 170)
        Me.mem_tlpTopClassYear.Name = "mem_tlpTopClassYear"
        Me.mem_tlpTopClassYear.RowCount = 4
        Me.mem_tlpTopClassYear.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.mem_tlpTopClassYear.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.mem_tlpTopClassYear.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.mem_tlpTopClassYear.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.mem_tlpTopClassYear.Size = New System.Drawing.Size(216, 161)
        Me.mem_tlpTopClassYear.TabIndex = 9
        '
        'mem_imgTopClassYear
        '
        Me.mem_imgTopClassYear.BackColor = System.Drawing.Color.WhiteSmoke
        Me.mem_imgTopClassYear.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mem_imgTopClassYear.Cursor = System.Windows.Forms.Cursors.Hand
        Me.mem_imgTopClassYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_imgTopClassYear.Image = My.Resources.Resources.CcPerYear
        Me.mem_imgTopClassYear.Location = New System.Drawing.Point(3, 57)
        Me.mem_imgTopClassYear.Name = "mem_imgTopClassYear"
        Me.mem_imgTopClassYear.Size = New System.Drawing.Size(210, 61)
        Me.mem_imgTopClassYear.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.mem_imgTopClassYear.TabIndex = 24
        Me.mem_imgTopClassYear.TabStop = False
        '
        'mem_tlpNudTopClass
        '
        Me.mem_tlpNudTopClass.AutoSize = True
        Me.mem_tlpNudTopClass.ColumnCount = 3
        Me.mem_tlpNudTopClass.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.mem_tlpNudTopClass.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.mem_tlpNudTopClass.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.mem_tlpNudTopClass.Controls.Add(Me.mem_nudToTopClassYear, 2, 0)
        Me.mem_tlpNudTopClass.Controls.Add(Me.mem_nudFromTopClassYear, 0, 0)
        Me.mem_tlpNudTopClass.Controls.Add(Me.mem_lblTopClassTo, 1, 0)
        Me.mem_tlpNudTopClass.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_tlpNudTopClass.Location = New System.Drawing.Point(3, 124)
        Me.mem_tlpNudTopClass.Name = "mem_tlpNudTopClass"
        Me.mem_tlpNudTopClass.RowCount = 1
        Me.mem_tlpNudTopClass.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.mem_tlpNudTopClass.Size = New System.Drawing.Size(210, 34)
        Me.mem_tlpNudTopClass.TabIndex = 24
        '
        'mem_nudToTopClassYear
        '
        Me.mem_nudToTopClassYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_nudToTopClassYear.Location = New System.Drawing.Point(129, 3)
        Me.mem_nudToTopClassYear.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.mem_nudToTopClassYear.Minimum = New Decimal(New Integer() {1600, 0, 0, 0})
        Me.mem_nudToTopClassYear.Name = "mem_nudToTopClassYear"
        Me.mem_nudToTopClassYear.Size = New System.Drawing.Size(78, 28)
        Me.mem_nudToTopClassYear.TabIndex = 16
        Me.mem_nudToTopClassYear.Value = New Decimal(New Integer() {1900, 0, 0, 0})
        '
        'mem_nudFromTopClassYear
        '
        Me.mem_nudFromTopClassYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_nudFromTopClassYear.Location = New System.Drawing.Point(3, 3)
        Me.mem_nudFromTopClassYear.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.mem_nudFromTopClassYear.Minimum = New Decimal(New Integer() {1600, 0, 0, 0})
        Me.mem_nudFromTopClassYear.Name = "mem_nudFromTopClassYear"
        Me.mem_nudFromTopClassYear.Size = New System.Drawing.Size(78, 28)
        Me.mem_nudFromTopClassYear.TabIndex = 15
        Me.mem_nudFromTopClassYear.Value = New Decimal(New Integer() {1900, 0, 0, 0})
        '
        'mem_comboTopClassYear
        '
        Me.mem_comboTopClassYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_comboTopClassYear.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.mem_comboTopClassYear.FormattingEnabled = True
        Me.mem_comboTopClassYear.Location = New System.Drawing.Point(3, 23)
        Me.mem_comboTopClassYear.Name = "mem_comboTopClassYear"
        Me.mem_comboTopClassYear.Size = New System.Drawing.Size(210, 28)
        Me.mem_comboTopClassYear.TabIndex = 25
        '
        'mem_tlpTopClass
        '
        Me.mem_tlpTopClass.ColumnCount = 1
        Me.mem_tlpTopClass.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.mem_tlpTopClass.Controls.Add(Me.mem_lblTopClass, 0, 0)
        Me.mem_tlpTopClass.Controls.Add(Me.mem_comboTopClass, 0, 1)
        Me.mem_tlpTopClass.Controls.Add(Me.mem_imgTopClass, 0, 2)
        Me.mem_tlpTopClass.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_tlpTopClass.Location = New System.Drawing.Point(447, 170)
        Me.mem_tlpTopClass.Name = "mem_tlpTopClass"
        Me.mem_tlpTopClass.RowCount = 4
        Me.mem_tlpTopClass.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.mem_tlpTopClass.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.mem_tlpTopClass.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.mem_tlpTopClass.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.mem_tlpTopClass.Size = New System.Drawing.Size(216, 161)
        Me.mem_tlpTopClass.TabIndex = 10
        '
        'mem_comboTopClass
        '
        Me.mem_comboTopClass.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_comboTopClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.mem_comboTopClass.FormattingEnabled = True
        Me.mem_comboTopClass.Location = New System.Drawing.Point(3, 23)
        Me.mem_comboTopClass.Name = "mem_comboTopClass"
        Me.mem_comboTopClass.Size = New System.Drawing.Size(210, 28)
        Me.mem_comboTopClass.TabIndex = 26
        '
        'mem_imgTopClass
        '
        Me.mem_imgTopClass.BackColor = System.Drawing.Color.WhiteSmoke
        Me.mem_imgTopClass.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mem_imgTopClass.Cursor = System.Windows.Forms.Cursors.Hand
        Me.mem_imgTopClass.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mem_imgTopClass.Image = My.Resources.Resources.PatPerYear
        Me.mem_imgTopClass.Location = New System.Drawing.Point(3, 57)
        Me.mem_imgTopClass.Name = "mem_imgTopClass"
        Me.mem_imgTopClass.Size = New System.Drawing.Size(210, 66)
        Me.mem_imgTopClass.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.mem_imgTopClass.TabIndex = 27
        Me.mem_imgTopClass.TabStop = False
        '
        'tlpMain
        '
        Me.tlpMain.BackColor = System.Drawing.SystemColors.Control
        Me.tlpMain.ColumnCount = 1
        Me.tlpMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpMain.Controls.Add(Me.panlSeperatorLineTop, 0, 1)
        Me.tlpMain.Controls.Add(Me.tlpTopOptions, 0, 0)
        Me.tlpMain.Controls.Add(Me.cmdCancel, 0, 4)
        Me.tlpMain.Controls.Add(Me.tabCtrl, 0, 2)
        Me.tlpMain.Controls.Add(Me.panlSeperatorLineBottom, 0, 3)
        Me.tlpMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpMain.Location = New System.Drawing.Point(0, 0)
        Me.tlpMain.Name = "tlpMain"
        Me.tlpMain.RowCount = 5
        Me.tlpMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 8.0!))
        Me.tlpMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 8.0!))
        Me.tlpMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tlpMain.Size = New System.Drawing.Size(910, 660)
        Me.tlpMain.TabIndex = 26
        '
        'panlSeperatorLineTop
        '
        Me.panlSeperatorLineTop.BackColor = System.Drawing.Color.DimGray
        Me.panlSeperatorLineTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panlSeperatorLineTop.Location = New System.Drawing.Point(3, 69)
        Me.panlSeperatorLineTop.Name = "panlSeperatorLineTop"
        Me.panlSeperatorLineTop.Size = New System.Drawing.Size(904, 2)
        Me.panlSeperatorLineTop.TabIndex = 31
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'FormAnalyse
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(910, 660)
        Me.Controls.Add(Me.tlpMain)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormAnalyse"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.fam_tlpFamSegYear.ResumeLayout(False)
        Me.fam_tlpFamSegYear.PerformLayout()
        CType(Me.fam_imgFamSegYear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fam_tlpNudFamsPerSegPerYr.ResumeLayout(False)
        CType(Me.fam_nudFromFamSegYear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fam_nudToFamSegYear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fam_tlpCntrYear.ResumeLayout(False)
        Me.fam_tlpCntrYear.PerformLayout()
        CType(Me.fam_imgCntrYear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fam_tlpNudCtrPerYr.ResumeLayout(False)
        CType(Me.fam_nudToCntrYear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fam_nudFromCntrYear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fam_tlpFamSegPie.ResumeLayout(False)
        Me.fam_tlpFamSegPie.PerformLayout()
        CType(Me.fam_imgFamSegPie, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fam_tlpMain.ResumeLayout(False)
        Me.fam_tlpLegalStatus.ResumeLayout(False)
        Me.fam_tlpLegalStatus.PerformLayout()
        CType(Me.fam_imgTopRs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fam_tlpTopEv.ResumeLayout(False)
        Me.fam_tlpTopEv.PerformLayout()
        CType(Me.fam_imgTopEv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fam_tlpPatYear.ResumeLayout(False)
        Me.fam_tlpPatYear.PerformLayout()
        CType(Me.fam_imgPatYear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fam_tlpNudPatentsPerYr.ResumeLayout(False)
        CType(Me.fam_nudToPatYear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fam_nudFromPatYear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fam_tlpFamSeg.ResumeLayout(False)
        Me.fam_tlpFamSeg.PerformLayout()
        CType(Me.fam_imgFamSeg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fam_tlpCntrPie.ResumeLayout(False)
        Me.fam_tlpCntrPie.PerformLayout()
        CType(Me.fam_imgCntrCake, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fam_tlpAppYear.ResumeLayout(False)
        Me.fam_tlpAppYear.PerformLayout()
        CType(Me.fam_imgAppYear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fam_tlpNudAppPerYear.ResumeLayout(False)
        CType(Me.fam_nudToAppYear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fam_nudFromAppYear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fam_tlpTopEvYr.ResumeLayout(False)
        Me.fam_tlpTopEvYr.PerformLayout()
        Me.fam_tlpNudEvPerYr.ResumeLayout(False)
        CType(Me.fam_nudToEvYear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fam_nudFromEvYear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fam_imgTopEvPerYear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fam_tlpTopClassYear.ResumeLayout(False)
        Me.fam_tlpTopClassYear.PerformLayout()
        CType(Me.fam_imgTopClassYear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fam_tlpNudTopClass.ResumeLayout(False)
        CType(Me.fam_nudToTopClassYear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fam_nudFromTopClassYear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fam_tlpTopClass.ResumeLayout(False)
        Me.fam_tlpTopClass.PerformLayout()
        CType(Me.fam_imgTopClass, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlpTopOptions.ResumeLayout(False)
        Me.tlpTopOptions.PerformLayout()
        Me.tabCtrl.ResumeLayout(False)
        Me.tabPgFam.ResumeLayout(False)
        Me.tabPgMem.ResumeLayout(False)
        Me.mem_tlpMain.ResumeLayout(False)
        Me.mem_tlpCntrYear.ResumeLayout(False)
        Me.mem_tlpCntrYear.PerformLayout()
        Me.mem_tlpNudCtrPerYr.ResumeLayout(False)
        CType(Me.mem_nudToCntrYear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mem_nudFromCntrYear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mem_imgCntrYear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mem_tlpCntrPie.ResumeLayout(False)
        Me.mem_tlpCntrPie.PerformLayout()
        CType(Me.mem_imgCntrCake, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mem_tlpPatYear.ResumeLayout(False)
        Me.mem_tlpPatYear.PerformLayout()
        CType(Me.mem_imgPatYear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mem_tlpNudPatentsPerYr.ResumeLayout(False)
        CType(Me.mem_nudToPatYear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mem_nudFromPatYear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mem_tlpAppYear.ResumeLayout(False)
        Me.mem_tlpAppYear.PerformLayout()
        CType(Me.mem_imgAppYear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mem_tlpNudAppPerYear.ResumeLayout(False)
        CType(Me.mem_nudToAppYear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mem_nudFromAppYear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mem_tlpLegalStatus.ResumeLayout(False)
        Me.mem_tlpLegalStatus.PerformLayout()
        CType(Me.mem_imgTopRs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mem_tlpTopClassYear.ResumeLayout(False)
        Me.mem_tlpTopClassYear.PerformLayout()
        CType(Me.mem_imgTopClassYear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mem_tlpNudTopClass.ResumeLayout(False)
        CType(Me.mem_nudToTopClassYear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mem_nudFromTopClassYear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mem_tlpTopClass.ResumeLayout(False)
        Me.mem_tlpTopClass.PerformLayout()
        CType(Me.mem_imgTopClass, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlpMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
