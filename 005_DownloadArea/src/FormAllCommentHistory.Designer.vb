<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAllCommentHistory
    Inherits RentaRia.InavBaseForm

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAllCommentHistory))
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewRowExt1 As RentaRia.DataGridViewRowExt = New RentaRia.DataGridViewRowExt()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.rTxtBxName = New RentaRia.TextboxExt()
        Me.rTxtBxDte = New RentaRia.TextboxExt()
        Me.rTxtBxPatNo = New RentaRia.TextboxExt()
        Me.cmboBoxStat = New RentaRia.ImageComboBoxExt()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.rTxtBxAbst = New Common.Controls.SipFlatTextBox()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.btnCmtHstr = New RentaRia.ButtonExt()
        Me.lblFamCmt = New RentaRia.LabelExt()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.addFldTab = New DownloadArea.AddFldTable()
        Me.lblAddFld = New RentaRia.LabelExt()
        Me.BottomPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdNewCmt = New RentaRia.ButtonExt()
        Me.rTxtBxCmt = New Common.Controls.SipFlatTextBox()
        Me.gbSeparator = New System.Windows.Forms.GroupBox()
        Me.cmdSveCmt = New RentaRia.ButtonExt()
        Me.cmdCancel = New RentaRia.ButtonExt()
        Me.dataGridVwPatCmt = New RentaRia.DataGridViewExt()
        Me.clmnPatNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmnDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmnCmtName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmnCmt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmnClr = New System.Windows.Forms.DataGridViewImageColumn()
        Me.clmnStat = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmnRem = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.clmnTme = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmnCmtId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lblPatCmt = New RentaRia.LabelExt()
        Me.Panel1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel6.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.BottomPanel.SuspendLayout()
        CType(Me.dataGridVwPatCmt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList.Images.SetKeyName(0, "test.png")
        '
        'rTxtBxName
        '
        Me.rTxtBxName.BackColor = System.Drawing.SystemColors.Window
        Me.rTxtBxName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rTxtBxName.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rTxtBxName.HideSelection = False
        Me.rTxtBxName.Location = New System.Drawing.Point(389, 103)
        Me.rTxtBxName.Name = "rTxtBxName"
        Me.rTxtBxName.ReadOnly = True
        Me.rTxtBxName.Size = New System.Drawing.Size(374, 21)
        Me.rTxtBxName.TabIndex = 26
        Me.rTxtBxName.TextBoxWhiteBorder = 3
        '
        'rTxtBxDte
        '
        Me.rTxtBxDte.BackColor = System.Drawing.SystemColors.Window
        Me.rTxtBxDte.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rTxtBxDte.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rTxtBxDte.HideSelection = False
        Me.rTxtBxDte.Location = New System.Drawing.Point(167, 103)
        Me.rTxtBxDte.Name = "rTxtBxDte"
        Me.rTxtBxDte.ReadOnly = True
        Me.rTxtBxDte.Size = New System.Drawing.Size(216, 21)
        Me.rTxtBxDte.TabIndex = 24
        Me.rTxtBxDte.TextBoxWhiteBorder = 3
        '
        'rTxtBxPatNo
        '
        Me.rTxtBxPatNo.BackColor = System.Drawing.SystemColors.Window
        Me.rTxtBxPatNo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rTxtBxPatNo.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rTxtBxPatNo.HideSelection = False
        Me.rTxtBxPatNo.Location = New System.Drawing.Point(3, 103)
        Me.rTxtBxPatNo.Name = "rTxtBxPatNo"
        Me.rTxtBxPatNo.ReadOnly = True
        Me.rTxtBxPatNo.Size = New System.Drawing.Size(158, 21)
        Me.rTxtBxPatNo.TabIndex = 17
        Me.rTxtBxPatNo.TextBoxWhiteBorder = 3
        '
        'cmboBoxStat
        '
        Me.cmboBoxStat.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.cmboBoxStat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmboBoxStat.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.cmboBoxStat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmboBoxStat.Location = New System.Drawing.Point(167, 3)
        Me.cmboBoxStat.MinimumSize = New System.Drawing.Size(20, 0)
        Me.cmboBoxStat.Name = "cmboBoxStat"
        CType(Me.cmboBoxStat, RentaRia.ComboBoxExt).SelectedKey = -1
        Me.cmboBoxStat.Size = New System.Drawing.Size(216, 21)
        Me.cmboBoxStat.TabIndex = 23
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Panel1.Controls.Add(Me.SplitContainer1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(5, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1097, 712)
        Me.Panel1.TabIndex = 27
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.Color.Gray
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.SplitContainer1.Panel1.Controls.Add(Me.rTxtBxAbst)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel6)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblFamCmt)
        Me.SplitContainer1.Panel1.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.SplitContainer1.Panel1MinSize = 70
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Panel2MinSize = 340
        Me.SplitContainer1.Size = New System.Drawing.Size(1097, 712)
        Me.SplitContainer1.SplitterDistance = 117
        Me.SplitContainer1.TabIndex = 31
        '
        'rTxtBxAbst
        '
        Me.rTxtBxAbst.AutomatikScrollManagment = True
        Me.rTxtBxAbst.AutoUpdateLinks = True
        Me.rTxtBxAbst.BackColor = System.Drawing.SystemColors.Window
        Me.rTxtBxAbst.BorderColor = System.Drawing.Color.Gray
        Me.rTxtBxAbst.DetectUrls = True
        Me.rTxtBxAbst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rTxtBxAbst.DrawBorder = True
        Me.rTxtBxAbst.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rTxtBxAbst.HideSelection = False
        Me.rTxtBxAbst.Location = New System.Drawing.Point(0, 19)
        Me.rTxtBxAbst.Multiline = True
        Me.rTxtBxAbst.Name = "rTxtBxAbst"
        Me.rTxtBxAbst.ReadOnly = False
        Me.rTxtBxAbst.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fnil\fcharset0 Verdana;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\viewkind4\uc1\pard\f0\fs18\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.rTxtBxAbst.ScrollBars = Common.Controls.SipFlatTextBox.SipScrollBars.Vertical
        Me.rTxtBxAbst.ScrollEnabled = True
        Me.rTxtBxAbst.ScrollPosition = 0
        Me.rTxtBxAbst.SelectedRtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031\uc1 }" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.rTxtBxAbst.SelectedText = ""
        Me.rTxtBxAbst.SelectionBackColor = System.Drawing.Color.White
        Me.rTxtBxAbst.SelectionColor = System.Drawing.Color.Black
        Me.rTxtBxAbst.SelectionFont = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rTxtBxAbst.SelectionLength = 0
        Me.rTxtBxAbst.SelectionStart = 0
        Me.rTxtBxAbst.SimpleSearchEnabled = False
        Me.rTxtBxAbst.Size = New System.Drawing.Size(1097, 78)
        Me.rTxtBxAbst.TabIndex = 6
        Me.rTxtBxAbst.TextBoxWhiteBorder = 3
        Me.rTxtBxAbst.TextChangeEventActive = True
        Me.rTxtBxAbst.ZoomFactor = 1.0!
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.btnCmtHstr)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel6.Location = New System.Drawing.Point(0, 97)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(1097, 20)
        Me.Panel6.TabIndex = 7
        '
        'btnCmtHstr
        '
        Me.btnCmtHstr.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnCmtHstr.Location = New System.Drawing.Point(0, 0)
        Me.btnCmtHstr.Name = "btnCmtHstr"
        Me.btnCmtHstr.ReadState = False
        Me.btnCmtHstr.Size = New System.Drawing.Size(70, 19)
        Me.btnCmtHstr.TabIndex = 23
        Me.btnCmtHstr.Text = "Historie"
        Me.btnCmtHstr.TooltipText = ""
        Me.btnCmtHstr.UseVisualStyleBackColor = True
        '
        'lblFamCmt
        '
        Me.lblFamCmt.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblFamCmt.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFamCmt.Location = New System.Drawing.Point(0, 5)
        Me.lblFamCmt.Name = "lblFamCmt"
        Me.lblFamCmt.Size = New System.Drawing.Size(1097, 14)
        Me.lblFamCmt.TabIndex = 5
        Me.lblFamCmt.Text = "Firmenabstract"
        Me.lblFamCmt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer2
        '
        Me.SplitContainer2.BackColor = System.Drawing.Color.Gray
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.SplitContainer2.Panel1.Controls.Add(Me.addFldTab)
        Me.SplitContainer2.Panel1.Controls.Add(Me.lblAddFld)
        Me.SplitContainer2.Panel1.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.SplitContainer2.Panel1MinSize = 70
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.SplitContainer2.Panel2.Controls.Add(Me.BottomPanel)
        Me.SplitContainer2.Panel2.Controls.Add(Me.dataGridVwPatCmt)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Panel2)
        Me.SplitContainer2.Panel2.Controls.Add(Me.lblPatCmt)
        Me.SplitContainer2.Panel2.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.SplitContainer2.Panel2MinSize = 200
        Me.SplitContainer2.Size = New System.Drawing.Size(1097, 591)
        Me.SplitContainer2.SplitterDistance = 128
        Me.SplitContainer2.TabIndex = 0
        '
        'addFldTab
        '
        Me.addFldTab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.addFldTab.Location = New System.Drawing.Point(0, 19)
        Me.addFldTab.MakeHeaderFlat = False
        Me.addFldTab.Name = "addFldTab"
        Me.addFldTab.Size = New System.Drawing.Size(1097, 109)
        Me.addFldTab.TabIndex = 1
        '
        'lblAddFld
        '
        Me.lblAddFld.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblAddFld.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAddFld.Location = New System.Drawing.Point(0, 5)
        Me.lblAddFld.Name = "lblAddFld"
        Me.lblAddFld.Size = New System.Drawing.Size(1097, 14)
        Me.lblAddFld.TabIndex = 28
        Me.lblAddFld.Text = "Zusätzliche Felder"
        Me.lblAddFld.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BottomPanel
        '
        Me.BottomPanel.ColumnCount = 5
        Me.BottomPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.01848!))
        Me.BottomPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.26195!))
        Me.BottomPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 34.68261!))
        Me.BottomPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.01848!))
        Me.BottomPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.01848!))
        Me.BottomPanel.Controls.Add(Me.cmdNewCmt, 0, 0)
        Me.BottomPanel.Controls.Add(Me.cmboBoxStat, 1, 0)
        Me.BottomPanel.Controls.Add(Me.rTxtBxCmt, 0, 1)
        Me.BottomPanel.Controls.Add(Me.gbSeparator, 0, 2)
        Me.BottomPanel.Controls.Add(Me.rTxtBxPatNo, 0, 3)
        Me.BottomPanel.Controls.Add(Me.rTxtBxDte, 1, 3)
        Me.BottomPanel.Controls.Add(Me.rTxtBxName, 2, 3)
        Me.BottomPanel.Controls.Add(Me.cmdSveCmt, 3, 3)
        Me.BottomPanel.Controls.Add(Me.cmdCancel, 4, 3)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Location = New System.Drawing.Point(0, 330)
        Me.BottomPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.BottomPanel.Name = "BottomPanel"
        Me.BottomPanel.RowCount = 4
        Me.BottomPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.BottomPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BottomPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.BottomPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.BottomPanel.Size = New System.Drawing.Size(1097, 124)
        Me.BottomPanel.TabIndex = 0
        '
        'cmdNewCmt
        '
        Me.cmdNewCmt.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.cmdNewCmt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdNewCmt.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdNewCmt.Location = New System.Drawing.Point(3, 3)
        Me.cmdNewCmt.Name = "cmdNewCmt"
        Me.cmdNewCmt.ReadState = False
        Me.cmdNewCmt.Size = New System.Drawing.Size(158, 19)
        Me.cmdNewCmt.TabIndex = 33
        Me.cmdNewCmt.Text = "Kommentar hinzufügen"
        Me.cmdNewCmt.TooltipText = ""
        Me.cmdNewCmt.UseVisualStyleBackColor = False
        '
        'rTxtBxCmt
        '
        Me.rTxtBxCmt.AutomatikScrollManagment = True
        Me.rTxtBxCmt.AutoUpdateLinks = True
        Me.rTxtBxCmt.BackColor = System.Drawing.SystemColors.Window
        Me.rTxtBxCmt.BorderColor = System.Drawing.Color.Gray
        Me.BottomPanel.SetColumnSpan(Me.rTxtBxCmt, 5)
        Me.rTxtBxCmt.DetectUrls = True
        Me.rTxtBxCmt.Dock = System.Windows.Forms.DockStyle.Top
        Me.rTxtBxCmt.DrawBorder = True
        Me.rTxtBxCmt.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rTxtBxCmt.HideSelection = False
        Me.rTxtBxCmt.Location = New System.Drawing.Point(3, 27)
        Me.rTxtBxCmt.MinimumSize = New System.Drawing.Size(80, 60)
        Me.rTxtBxCmt.Multiline = True
        Me.rTxtBxCmt.Name = "rTxtBxCmt"
        Me.rTxtBxCmt.ReadOnly = False
        Me.rTxtBxCmt.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fnil\fcharset0 Verdana;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\viewkind4\uc1\pard\f0\fs18\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.rTxtBxCmt.ScrollBars = Common.Controls.SipFlatTextBox.SipScrollBars.Vertical
        Me.rTxtBxCmt.ScrollEnabled = True
        Me.rTxtBxCmt.ScrollPosition = 0
        Me.rTxtBxCmt.SelectedRtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031\uc1 }" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.rTxtBxCmt.SelectedText = ""
        Me.rTxtBxCmt.SelectionBackColor = System.Drawing.Color.White
        Me.rTxtBxCmt.SelectionColor = System.Drawing.Color.Black
        Me.rTxtBxCmt.SelectionFont = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rTxtBxCmt.SelectionLength = 0
        Me.rTxtBxCmt.SelectionStart = 0
        Me.rTxtBxCmt.SimpleSearchEnabled = False
        Me.rTxtBxCmt.Size = New System.Drawing.Size(1091, 60)
        Me.rTxtBxCmt.TabIndex = 32
        Me.rTxtBxCmt.TextBoxWhiteBorder = 3
        Me.rTxtBxCmt.TextChangeEventActive = True
        Me.rTxtBxCmt.ZoomFactor = 1.0!
        '
        'gbSeparator
        '
        Me.BottomPanel.SetColumnSpan(Me.gbSeparator, 5)
        Me.gbSeparator.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbSeparator.Location = New System.Drawing.Point(3, 93)
        Me.gbSeparator.Name = "gbSeparator"
        Me.gbSeparator.Size = New System.Drawing.Size(1091, 4)
        Me.gbSeparator.TabIndex = 34
        Me.gbSeparator.TabStop = False
        '
        'cmdSveCmt
        '
        Me.cmdSveCmt.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.cmdSveCmt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdSveCmt.Enabled = False
        Me.cmdSveCmt.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdSveCmt.Location = New System.Drawing.Point(769, 103)
        Me.cmdSveCmt.Name = "cmdSveCmt"
        Me.cmdSveCmt.ReadState = False
        Me.cmdSveCmt.Size = New System.Drawing.Size(158, 19)
        Me.cmdSveCmt.TabIndex = 29
        Me.cmdSveCmt.Text = "Speichern"
        Me.cmdSveCmt.TooltipText = ""
        Me.cmdSveCmt.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.cmdCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdCancel.Location = New System.Drawing.Point(933, 103)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.ReadState = False
        Me.cmdCancel.Size = New System.Drawing.Size(161, 19)
        Me.cmdCancel.TabIndex = 31
        Me.cmdCancel.Text = "Abbrechen"
        Me.cmdCancel.TooltipText = ""
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'dataGridVwPatCmt
        '
        Me.dataGridVwPatCmt.AllowUserToAddRows = False
        Me.dataGridVwPatCmt.AllowUserToDeleteRows = False
        Me.dataGridVwPatCmt.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dataGridVwPatCmt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dataGridVwPatCmt.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.MenuHighlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dataGridVwPatCmt.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dataGridVwPatCmt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.clmnPatNo, Me.clmnDate, Me.clmnCmtName, Me.clmnCmt, Me.clmnClr, Me.clmnStat, Me.clmnRem, Me.clmnTme, Me.clmnCmtId})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.MenuText
        DataGridViewCellStyle3.Padding = New System.Windows.Forms.Padding(5, 2, 2, 2)
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.MenuText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dataGridVwPatCmt.DefaultCellStyle = DataGridViewCellStyle3
        Me.dataGridVwPatCmt.Dock = System.Windows.Forms.DockStyle.Top
        Me.dataGridVwPatCmt.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dataGridVwPatCmt.GridColor = System.Drawing.Color.White
        Me.dataGridVwPatCmt.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.dataGridVwPatCmt.Location = New System.Drawing.Point(0, 24)
        Me.dataGridVwPatCmt.MultiSelect = False
        Me.dataGridVwPatCmt.Name = "dataGridVwPatCmt"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.Padding = New System.Windows.Forms.Padding(50, 0, 2, 0)
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dataGridVwPatCmt.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.dataGridVwPatCmt.RowHeadersVisible = False
        Me.dataGridVwPatCmt.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle7.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.dataGridVwPatCmt.RowsDefaultCellStyle = DataGridViewCellStyle7
        DataGridViewRowExt1.Height = 24
        DataGridViewRowExt1.Key = CType(-1, Long)
        DataGridViewRowExt1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        DataGridViewRowExt1.UniqueKey = Nothing
        Me.dataGridVwPatCmt.RowTemplate = DataGridViewRowExt1
        Me.dataGridVwPatCmt.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dataGridVwPatCmt.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dataGridVwPatCmt.ShowEditingIcon = False
        Me.dataGridVwPatCmt.Size = New System.Drawing.Size(1097, 171)
        Me.dataGridVwPatCmt.TabIndex = 21
        '
        'clmnPatNo
        '
        Me.clmnPatNo.FillWeight = 20.0!
        Me.clmnPatNo.HeaderText = "Patentnummer"
        Me.clmnPatNo.Name = "clmnPatNo"
        Me.clmnPatNo.ReadOnly = True
        Me.clmnPatNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clmnPatNo.Width = 150
        '
        'clmnDate
        '
        Me.clmnDate.HeaderText = "Datum"
        Me.clmnDate.Name = "clmnDate"
        Me.clmnDate.ReadOnly = True
        Me.clmnDate.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clmnDate.Width = 170
        '
        'clmnCmtName
        '
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.clmnCmtName.DefaultCellStyle = DataGridViewCellStyle8
        Me.clmnCmtName.HeaderText = "Autor"
        Me.clmnCmtName.Name = "clmnCmtName"
        Me.clmnCmtName.ReadOnly = True
        Me.clmnCmtName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clmnCmtName.Width = 180
        '
        'clmnCmt
        '
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.NullValue = Nothing
        Me.clmnCmt.DefaultCellStyle = DataGridViewCellStyle9
        Me.clmnCmt.HeaderText = "Kommentar"
        Me.clmnCmt.Name = "clmnCmt"
        Me.clmnCmt.ReadOnly = True
        Me.clmnCmt.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.clmnCmt.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clmnCmt.Width = 306
        '
        'clmnClr
        '
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.clmnClr.DefaultCellStyle = DataGridViewCellStyle10
        Me.clmnClr.HeaderText = ""
        Me.clmnClr.Name = "clmnClr"
        Me.clmnClr.ReadOnly = True
        Me.clmnClr.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.clmnClr.Width = 40
        '
        'clmnStat
        '
        Me.clmnStat.HeaderText = "Status"
        Me.clmnStat.Name = "clmnStat"
        Me.clmnStat.ReadOnly = True
        Me.clmnStat.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clmnStat.Width = 180
        '
        'clmnRem
        '
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle11.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.clmnRem.DefaultCellStyle = DataGridViewCellStyle11
        Me.clmnRem.HeaderText = ""
        Me.clmnRem.Name = "clmnRem"
        Me.clmnRem.Width = 50
        '
        'clmnTme
        '
        Me.clmnTme.HeaderText = "invisibleDteTme"
        Me.clmnTme.Name = "clmnTme"
        Me.clmnTme.ReadOnly = True
        Me.clmnTme.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.clmnTme.Visible = False
        '
        'clmnCmtId
        '
        Me.clmnCmtId.HeaderText = "invisibleCmtId"
        Me.clmnCmtId.Name = "clmnCmtId"
        Me.clmnCmtId.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 19)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1097, 5)
        Me.Panel2.TabIndex = 22
        '
        'lblPatCmt
        '
        Me.lblPatCmt.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPatCmt.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPatCmt.Location = New System.Drawing.Point(0, 5)
        Me.lblPatCmt.Margin = New System.Windows.Forms.Padding(3)
        Me.lblPatCmt.Name = "lblPatCmt"
        Me.lblPatCmt.Size = New System.Drawing.Size(1097, 14)
        Me.lblPatCmt.TabIndex = 20
        Me.lblPatCmt.Text = "Bewertungskommentar Historie"
        Me.lblPatCmt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FormAllCommentHistory
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1107, 712)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(782, 573)
        Me.Name = "FormAllCommentHistory"
        Me.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Text = "-"
        Me.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.BottomPanel.ResumeLayout(False)
        Me.BottomPanel.PerformLayout()
        CType(Me.dataGridVwPatCmt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents rTxtBxName As RentaRia.TextboxExt
    Friend WithEvents rTxtBxDte As RentaRia.TextboxExt
    Friend WithEvents rTxtBxPatNo As RentaRia.TextboxExt
    Friend WithEvents rTxtBxAbst As Common.Controls.SipFlatTextBox
    Friend WithEvents cmboBoxStat As RentaRia.ImageComboBoxExt
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents btnCmtHstr As RentaRia.ButtonExt
    Friend WithEvents lblFamCmt As RentaRia.LabelExt
    Friend WithEvents dataGridVwPatCmt As RentaRia.DataGridViewExt
    Friend WithEvents clmnPatNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmnDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmnCmtName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmnCmt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmnClr As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents clmnStat As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmnRem As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents clmnTme As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmnCmtId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblPatCmt As RentaRia.LabelExt
    Friend WithEvents addFldTab As DownloadArea.AddFldTable
    Friend WithEvents lblAddFld As RentaRia.LabelExt
    Friend WithEvents BottomPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents rTxtBxCmt As Common.Controls.SipFlatTextBox
    Friend WithEvents gbSeparator As System.Windows.Forms.GroupBox
    Friend WithEvents cmdSveCmt As RentaRia.ButtonExt
    Friend WithEvents cmdCancel As RentaRia.ButtonExt
    Friend WithEvents cmdNewCmt As RentaRia.ButtonExt
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
End Class
