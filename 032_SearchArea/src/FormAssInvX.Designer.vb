<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAssInvX
    Inherits Common.Forms.SipSimpleForm

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAssInvX))
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.btnRight = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.btnOk = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.btnCancel = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.fltSel = New RentaRia.DataGridViewColumnFilter()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.Label2 = New LngSelect.LocalisedControls.Label()
        Me.fltFound = New RentaRia.DataGridViewColumnFilter()
        Me.Label1 = New LngSelect.LocalisedControls.Label()
        Me.lblTopList = New LngSelect.LocalisedControls.Label()
        Me.lblFoundCount = New LngSelect.LocalisedControls.Label()
        Me.btnSelPhrase1 = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.btnSelAll1 = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.lblAllEtys = New LngSelect.LocalisedControls.Label()
        Me.btnRemSel2 = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.btnSelPhrase2 = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.lblSelCount = New LngSelect.LocalisedControls.Label()
        Me.btnSelAll2 = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.btnSearch = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel40 = New System.Windows.Forms.Panel()
        Me.Panel24 = New System.Windows.Forms.Panel()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.Panel34 = New System.Windows.Forms.Panel()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.Panel20 = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Panel19 = New System.Windows.Forms.Panel()
        Me.Panel35 = New System.Windows.Forms.Panel()
        Me.Panel36 = New System.Windows.Forms.Panel()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.Panel23 = New System.Windows.Forms.Panel()
        Me.Panel39 = New System.Windows.Forms.Panel()
        Me.Panel25 = New System.Windows.Forms.Panel()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.Panel33 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.txtSrchExmpl = New System.Windows.Forms.TextBox()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel31 = New System.Windows.Forms.Panel()
        Me.Panel32 = New System.Windows.Forms.Panel()
        Me.SplitContainer = New System.Windows.Forms.SplitContainer()
        Me.ctrlFoundList = New SearchArea.AssInvKdLsView()
        Me.colCountry = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel37 = New System.Windows.Forms.Panel()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.Panel18 = New System.Windows.Forms.Panel()
        Me.Panel42 = New System.Windows.Forms.Panel()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.Label7 = New LngSelect.LocalisedControls.Label()
        Me.Panel17 = New System.Windows.Forms.Panel()
        Me.Label4 = New LngSelect.LocalisedControls.Label()
        Me.Panel28 = New System.Windows.Forms.Panel()
        Me.Panel30 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ctrlSelList = New SearchArea.AssInvKdLsView()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel38 = New System.Windows.Forms.Panel()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.Panel41 = New System.Windows.Forms.Panel()
        Me.Panel21 = New System.Windows.Forms.Panel()
        Me.Label6 = New LngSelect.LocalisedControls.Label()
        Me.Panel22 = New System.Windows.Forms.Panel()
        Me.Label5 = New LngSelect.LocalisedControls.Label()
        Me.Panel26 = New System.Windows.Forms.Panel()
        Me.Panel27 = New System.Windows.Forms.Panel()
        Me.Panel29 = New System.Windows.Forms.Panel()
        CType(Me.btnRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnOk, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnSelPhrase1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnSelAll1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnRemSel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnSelPhrase2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnSelAll2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel14.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel24.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel23.SuspendLayout()
        Me.Panel25.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.SplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer.Panel1.SuspendLayout()
        Me.SplitContainer.Panel2.SuspendLayout()
        Me.SplitContainer.SuspendLayout()
        CType(Me.ctrlFoundList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel13.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.Panel17.SuspendLayout()
        CType(Me.ctrlSelList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel15.SuspendLayout()
        Me.Panel21.SuspendLayout()
        Me.Panel22.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnRight
        '
        Me.btnRight.AllowDrag = False
        Me.btnRight.BackColor = System.Drawing.Color.Transparent
        Me.btnRight.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnRight.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnRight.ButtonText = "209"
        Me.btnRight.Checked = False
        Me.btnRight.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnRight.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnRight.DrawEdge = True
        Me.btnRight.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnRight.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.btnRight.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnRight.GlowEnabled = False
        Me.btnRight.Image = My.Resources.Resources.down
        Me.btnRight.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnRight.LngId = CType(209, Long)
        Me.btnRight.Location = New System.Drawing.Point(12, 84)
        Me.btnRight.MinimumSize = New System.Drawing.Size(27, 20)
        Me.btnRight.Name = "btnRight"
        Me.btnRight.PaintBorder = True
        Me.btnRight.ShowFocus = True
        Me.btnRight.Size = New System.Drawing.Size(106, 20)
        Me.btnRight.TabIndex = 50
        Me.btnRight.Text = "Hinzufügen"
        Me.btnRight.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.btnRight.ToolTip = ""
        Me.btnRight.UseFixedBackColor = False
        '
        'btnOk
        '
        Me.btnOk.AllowDrag = False
        Me.btnOk.BackColor = System.Drawing.Color.Transparent
        Me.btnOk.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnOk.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnOk.ButtonText = "OK"
        Me.btnOk.Checked = False
        Me.btnOk.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnOk.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnOk.DrawEdge = True
        Me.btnOk.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnOk.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.btnOk.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOk.GlowEnabled = False
        Me.btnOk.Image = Nothing
        Me.btnOk.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnOk.LngId = CType(2631, Long)
        Me.btnOk.Location = New System.Drawing.Point(340, 0)
        Me.btnOk.MinimumSize = New System.Drawing.Size(27, 20)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.PaintBorder = True
        Me.btnOk.ShowFocus = True
        Me.btnOk.Size = New System.Drawing.Size(163, 22)
        Me.btnOk.TabIndex = 49
        Me.btnOk.Text = "Zur Suche hinzufügen"
        Me.btnOk.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.btnOk.ToolTip = ""
        Me.btnOk.UseFixedBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.AllowDrag = False
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnCancel.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnCancel.ButtonText = "24"
        Me.btnCancel.Checked = False
        Me.btnCancel.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnCancel.DrawEdge = True
        Me.btnCancel.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnCancel.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.btnCancel.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.GlowEnabled = False
        Me.btnCancel.Image = Nothing
        Me.btnCancel.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnCancel.LngId = CType(24, Long)
        Me.btnCancel.Location = New System.Drawing.Point(515, 0)
        Me.btnCancel.MinimumSize = New System.Drawing.Size(27, 20)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.PaintBorder = True
        Me.btnCancel.ShowFocus = True
        Me.btnCancel.Size = New System.Drawing.Size(106, 22)
        Me.btnCancel.TabIndex = 51
        Me.btnCancel.Text = "Abbrechen"
        Me.btnCancel.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.btnCancel.ToolTip = ""
        Me.btnCancel.UseFixedBackColor = False
        '
        'fltSel
        '
        Me.fltSel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fltSel.FilterByRows = False
        Me.fltSel.Location = New System.Drawing.Point(6, 0)
        Me.fltSel.Name = "fltSel"
        Me.fltSel.Size = New System.Drawing.Size(497, 22)
        Me.fltSel.TabIndex = 61
        '
        'Panel9
        '
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel9.Location = New System.Drawing.Point(0, 22)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(627, 5)
        Me.Panel9.TabIndex = 58
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label2.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Label2.LngId = CType(2105, Long)
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 14)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Filter"
        '
        'fltFound
        '
        Me.fltFound.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fltFound.FilterByRows = False
        Me.fltFound.Location = New System.Drawing.Point(6, 0)
        Me.fltFound.Name = "fltFound"
        Me.fltFound.Size = New System.Drawing.Size(497, 22)
        Me.fltFound.TabIndex = 57
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label1.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Label1.LngId = CType(2105, Long)
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 14)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Filter"
        '
        'lblTopList
        '
        Me.lblTopList.AutoSize = True
        Me.lblTopList.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblTopList.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblTopList.LngId = CType(32, Long)
        Me.lblTopList.Location = New System.Drawing.Point(6, 8)
        Me.lblTopList.Name = "lblTopList"
        Me.lblTopList.Size = New System.Drawing.Size(60, 14)
        Me.lblTopList.TabIndex = 59
        Me.lblTopList.Text = "Auswahl"
        '
        'lblFoundCount
        '
        Me.lblFoundCount.AutoSize = True
        Me.lblFoundCount.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblFoundCount.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblFoundCount.LngId = CType(0, Long)
        Me.lblFoundCount.Location = New System.Drawing.Point(49, 0)
        Me.lblFoundCount.Name = "lblFoundCount"
        Me.lblFoundCount.Size = New System.Drawing.Size(15, 14)
        Me.lblFoundCount.TabIndex = 25
        Me.lblFoundCount.Text = "0"
        '
        'btnSelPhrase1
        '
        Me.btnSelPhrase1.AllowDrag = False
        Me.btnSelPhrase1.BackColor = System.Drawing.Color.Transparent
        Me.btnSelPhrase1.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnSelPhrase1.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnSelPhrase1.ButtonText = "2713"
        Me.btnSelPhrase1.Checked = False
        Me.btnSelPhrase1.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnSelPhrase1.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnSelPhrase1.DrawEdge = True
        Me.btnSelPhrase1.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnSelPhrase1.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.btnSelPhrase1.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelPhrase1.GlowEnabled = False
        Me.btnSelPhrase1.Image = Nothing
        Me.btnSelPhrase1.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnSelPhrase1.LngId = CType(2713, Long)
        Me.btnSelPhrase1.Location = New System.Drawing.Point(12, 44)
        Me.btnSelPhrase1.MinimumSize = New System.Drawing.Size(27, 20)
        Me.btnSelPhrase1.Name = "btnSelPhrase1"
        Me.btnSelPhrase1.PaintBorder = True
        Me.btnSelPhrase1.ShowFocus = True
        Me.btnSelPhrase1.Size = New System.Drawing.Size(106, 20)
        Me.btnSelPhrase1.TabIndex = 24
        Me.btnSelPhrase1.Text = "Begriff"
        Me.btnSelPhrase1.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.btnSelPhrase1.ToolTip = ""
        Me.btnSelPhrase1.UseFixedBackColor = False
        '
        'btnSelAll1
        '
        Me.btnSelAll1.AllowDrag = False
        Me.btnSelAll1.BackColor = System.Drawing.Color.Transparent
        Me.btnSelAll1.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnSelAll1.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnSelAll1.ButtonText = "42"
        Me.btnSelAll1.Checked = False
        Me.btnSelAll1.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnSelAll1.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnSelAll1.DrawEdge = True
        Me.btnSelAll1.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnSelAll1.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.btnSelAll1.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelAll1.GlowEnabled = False
        Me.btnSelAll1.Image = Nothing
        Me.btnSelAll1.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnSelAll1.LngId = CType(42, Long)
        Me.btnSelAll1.Location = New System.Drawing.Point(12, 24)
        Me.btnSelAll1.MinimumSize = New System.Drawing.Size(27, 20)
        Me.btnSelAll1.Name = "btnSelAll1"
        Me.btnSelAll1.PaintBorder = True
        Me.btnSelAll1.ShowFocus = True
        Me.btnSelAll1.Size = New System.Drawing.Size(106, 20)
        Me.btnSelAll1.TabIndex = 22
        Me.btnSelAll1.Text = "Alle"
        Me.btnSelAll1.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.btnSelAll1.ToolTip = ""
        Me.btnSelAll1.UseFixedBackColor = False
        '
        'lblAllEtys
        '
        Me.lblAllEtys.AutoSize = True
        Me.lblAllEtys.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblAllEtys.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblAllEtys.LngId = CType(268, Long)
        Me.lblAllEtys.Location = New System.Drawing.Point(6, 8)
        Me.lblAllEtys.Name = "lblAllEtys"
        Me.lblAllEtys.Size = New System.Drawing.Size(86, 14)
        Me.lblAllEtys.TabIndex = 53
        Me.lblAllEtys.Text = "Alle Einträge"
        '
        'btnRemSel2
        '
        Me.btnRemSel2.AllowDrag = False
        Me.btnRemSel2.BackColor = System.Drawing.Color.Transparent
        Me.btnRemSel2.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnRemSel2.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnRemSel2.ButtonText = "1054"
        Me.btnRemSel2.Checked = False
        Me.btnRemSel2.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnRemSel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnRemSel2.DrawEdge = True
        Me.btnRemSel2.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnRemSel2.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.btnRemSel2.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemSel2.GlowEnabled = False
        Me.btnRemSel2.Image = My.Resources.Resources.up
        Me.btnRemSel2.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnRemSel2.LngId = CType(1054, Long)
        Me.btnRemSel2.Location = New System.Drawing.Point(12, 22)
        Me.btnRemSel2.MinimumSize = New System.Drawing.Size(27, 20)
        Me.btnRemSel2.Name = "btnRemSel2"
        Me.btnRemSel2.PaintBorder = True
        Me.btnRemSel2.ShowFocus = True
        Me.btnRemSel2.Size = New System.Drawing.Size(106, 20)
        Me.btnRemSel2.TabIndex = 30
        Me.btnRemSel2.Text = "Entfernen"
        Me.btnRemSel2.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        Me.btnRemSel2.ToolTip = ""
        Me.btnRemSel2.UseFixedBackColor = False
        '
        'btnSelPhrase2
        '
        Me.btnSelPhrase2.AllowDrag = False
        Me.btnSelPhrase2.BackColor = System.Drawing.Color.Transparent
        Me.btnSelPhrase2.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnSelPhrase2.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnSelPhrase2.ButtonText = "2713"
        Me.btnSelPhrase2.Checked = False
        Me.btnSelPhrase2.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnSelPhrase2.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnSelPhrase2.DrawEdge = True
        Me.btnSelPhrase2.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnSelPhrase2.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.btnSelPhrase2.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelPhrase2.GlowEnabled = False
        Me.btnSelPhrase2.Image = Nothing
        Me.btnSelPhrase2.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnSelPhrase2.LngId = CType(2713, Long)
        Me.btnSelPhrase2.Location = New System.Drawing.Point(12, 84)
        Me.btnSelPhrase2.MinimumSize = New System.Drawing.Size(27, 20)
        Me.btnSelPhrase2.Name = "btnSelPhrase2"
        Me.btnSelPhrase2.PaintBorder = True
        Me.btnSelPhrase2.ShowFocus = True
        Me.btnSelPhrase2.Size = New System.Drawing.Size(106, 20)
        Me.btnSelPhrase2.TabIndex = 31
        Me.btnSelPhrase2.Text = "Begriff"
        Me.btnSelPhrase2.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.btnSelPhrase2.ToolTip = ""
        Me.btnSelPhrase2.UseFixedBackColor = False
        '
        'lblSelCount
        '
        Me.lblSelCount.AutoSize = True
        Me.lblSelCount.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblSelCount.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblSelCount.LngId = CType(0, Long)
        Me.lblSelCount.Location = New System.Drawing.Point(49, 0)
        Me.lblSelCount.Name = "lblSelCount"
        Me.lblSelCount.Size = New System.Drawing.Size(15, 14)
        Me.lblSelCount.TabIndex = 32
        Me.lblSelCount.Text = "0"
        '
        'btnSelAll2
        '
        Me.btnSelAll2.AllowDrag = False
        Me.btnSelAll2.BackColor = System.Drawing.Color.Transparent
        Me.btnSelAll2.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnSelAll2.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnSelAll2.ButtonText = "42"
        Me.btnSelAll2.Checked = False
        Me.btnSelAll2.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnSelAll2.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnSelAll2.DrawEdge = True
        Me.btnSelAll2.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnSelAll2.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.btnSelAll2.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelAll2.GlowEnabled = False
        Me.btnSelAll2.Image = Nothing
        Me.btnSelAll2.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnSelAll2.LngId = CType(42, Long)
        Me.btnSelAll2.Location = New System.Drawing.Point(12, 64)
        Me.btnSelAll2.MinimumSize = New System.Drawing.Size(27, 20)
        Me.btnSelAll2.Name = "btnSelAll2"
        Me.btnSelAll2.PaintBorder = True
        Me.btnSelAll2.ShowFocus = True
        Me.btnSelAll2.Size = New System.Drawing.Size(106, 20)
        Me.btnSelAll2.TabIndex = 29
        Me.btnSelAll2.Text = "Alle"
        Me.btnSelAll2.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.btnSelAll2.ToolTip = ""
        Me.btnSelAll2.UseFixedBackColor = False
        '
        'btnSearch
        '
        Me.btnSearch.AllowDrag = False
        Me.btnSearch.BackColor = System.Drawing.Color.Transparent
        Me.btnSearch.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnSearch.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnSearch.ButtonText = "305"
        Me.btnSearch.Checked = False
        Me.btnSearch.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnSearch.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSearch.DrawEdge = True
        Me.btnSearch.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnSearch.FixedMStat = Common.Controls.Constants.MouseState.none
        Me.btnSearch.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSearch.GlowEnabled = False
        Me.btnSearch.Image = Nothing
        Me.btnSearch.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.btnSearch.LngId = CType(305, Long)
        Me.btnSearch.Location = New System.Drawing.Point(515, 0)
        Me.btnSearch.MinimumSize = New System.Drawing.Size(27, 20)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.PaintBorder = True
        Me.btnSearch.ShowFocus = True
        Me.btnSearch.Size = New System.Drawing.Size(106, 20)
        Me.btnSearch.TabIndex = 26
        Me.btnSearch.Text = "Suchen"
        Me.btnSearch.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.btnSearch.ToolTip = ""
        Me.btnSearch.UseFixedBackColor = False
        '
        'Panel14
        '
        Me.Panel14.Controls.Add(Me.Panel4)
        Me.Panel14.Controls.Add(Me.Panel9)
        Me.Panel14.Controls.Add(Me.Panel11)
        Me.Panel14.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel14.Location = New System.Drawing.Point(0, 0)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(627, 55)
        Me.Panel14.TabIndex = 52
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.fltSel)
        Me.Panel4.Controls.Add(Me.Panel40)
        Me.Panel4.Controls.Add(Me.Panel24)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 27)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(627, 22)
        Me.Panel4.TabIndex = 65
        '
        'Panel40
        '
        Me.Panel40.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel40.Location = New System.Drawing.Point(0, 0)
        Me.Panel40.Name = "Panel40"
        Me.Panel40.Size = New System.Drawing.Size(6, 22)
        Me.Panel40.TabIndex = 62
        '
        'Panel24
        '
        Me.Panel24.Controls.Add(Me.Label2)
        Me.Panel24.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel24.Location = New System.Drawing.Point(503, 0)
        Me.Panel24.Name = "Panel24"
        Me.Panel24.Size = New System.Drawing.Size(124, 22)
        Me.Panel24.TabIndex = 0
        '
        'Panel11
        '
        Me.Panel11.Controls.Add(Me.lblTopList)
        Me.Panel11.Controls.Add(Me.Panel34)
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel11.Location = New System.Drawing.Point(0, 0)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(627, 22)
        Me.Panel11.TabIndex = 64
        '
        'Panel34
        '
        Me.Panel34.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel34.Location = New System.Drawing.Point(0, 0)
        Me.Panel34.Name = "Panel34"
        Me.Panel34.Size = New System.Drawing.Size(6, 22)
        Me.Panel34.TabIndex = 60
        '
        'Panel12
        '
        Me.Panel12.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel12.Location = New System.Drawing.Point(0, 277)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(627, 5)
        Me.Panel12.TabIndex = 4
        '
        'Panel20
        '
        Me.Panel20.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel20.Location = New System.Drawing.Point(0, 260)
        Me.Panel20.Name = "Panel20"
        Me.Panel20.Size = New System.Drawing.Size(627, 5)
        Me.Panel20.TabIndex = 56
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.btnOk)
        Me.Panel6.Controls.Add(Me.Panel19)
        Me.Panel6.Controls.Add(Me.btnCancel)
        Me.Panel6.Controls.Add(Me.Panel35)
        Me.Panel6.Controls.Add(Me.Panel36)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel6.Location = New System.Drawing.Point(0, 265)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(627, 27)
        Me.Panel6.TabIndex = 55
        '
        'Panel19
        '
        Me.Panel19.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel19.Location = New System.Drawing.Point(503, 0)
        Me.Panel19.Name = "Panel19"
        Me.Panel19.Size = New System.Drawing.Size(12, 22)
        Me.Panel19.TabIndex = 52
        '
        'Panel35
        '
        Me.Panel35.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel35.Location = New System.Drawing.Point(621, 0)
        Me.Panel35.Name = "Panel35"
        Me.Panel35.Size = New System.Drawing.Size(6, 22)
        Me.Panel35.TabIndex = 53
        '
        'Panel36
        '
        Me.Panel36.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel36.Location = New System.Drawing.Point(0, 22)
        Me.Panel36.Name = "Panel36"
        Me.Panel36.Size = New System.Drawing.Size(627, 5)
        Me.Panel36.TabIndex = 54
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.Panel23)
        Me.Panel7.Controls.Add(Me.Panel8)
        Me.Panel7.Controls.Add(Me.Panel10)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel7.Location = New System.Drawing.Point(0, 35)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(627, 55)
        Me.Panel7.TabIndex = 3
        '
        'Panel23
        '
        Me.Panel23.Controls.Add(Me.fltFound)
        Me.Panel23.Controls.Add(Me.Panel39)
        Me.Panel23.Controls.Add(Me.Panel25)
        Me.Panel23.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel23.Location = New System.Drawing.Point(0, 27)
        Me.Panel23.Name = "Panel23"
        Me.Panel23.Size = New System.Drawing.Size(627, 22)
        Me.Panel23.TabIndex = 64
        '
        'Panel39
        '
        Me.Panel39.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel39.Location = New System.Drawing.Point(0, 0)
        Me.Panel39.Name = "Panel39"
        Me.Panel39.Size = New System.Drawing.Size(6, 22)
        Me.Panel39.TabIndex = 58
        '
        'Panel25
        '
        Me.Panel25.Controls.Add(Me.Label1)
        Me.Panel25.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel25.Location = New System.Drawing.Point(503, 0)
        Me.Panel25.Name = "Panel25"
        Me.Panel25.Size = New System.Drawing.Size(124, 22)
        Me.Panel25.TabIndex = 1
        '
        'Panel8
        '
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel8.Location = New System.Drawing.Point(0, 22)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(627, 5)
        Me.Panel8.TabIndex = 48
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.lblAllEtys)
        Me.Panel10.Controls.Add(Me.Panel33)
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel10.Location = New System.Drawing.Point(0, 0)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(627, 22)
        Me.Panel10.TabIndex = 63
        '
        'Panel33
        '
        Me.Panel33.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel33.Location = New System.Drawing.Point(0, 0)
        Me.Panel33.Name = "Panel33"
        Me.Panel33.Size = New System.Drawing.Size(6, 22)
        Me.Panel33.TabIndex = 54
        '
        'Panel5
        '
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(0, 30)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(627, 5)
        Me.Panel5.TabIndex = 2
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.txtSrchExmpl)
        Me.Panel2.Controls.Add(Me.txtSearch)
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Controls.Add(Me.btnSearch)
        Me.Panel2.Controls.Add(Me.Panel31)
        Me.Panel2.Controls.Add(Me.Panel32)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 10)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(627, 20)
        Me.Panel2.TabIndex = 0
        '
        'txtSrchExmpl
        '
        Me.txtSrchExmpl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSrchExmpl.ForeColor = System.Drawing.Color.Gray
        Me.txtSrchExmpl.Location = New System.Drawing.Point(6, 0)
        Me.txtSrchExmpl.Name = "txtSrchExmpl"
        Me.txtSrchExmpl.Size = New System.Drawing.Size(497, 21)
        Me.txtSrchExmpl.TabIndex = 64
        '
        'txtSearch
        '
        Me.txtSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSearch.Location = New System.Drawing.Point(6, 0)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(497, 21)
        Me.txtSearch.TabIndex = 27
        '
        'Panel3
        '
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel3.Location = New System.Drawing.Point(503, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(12, 20)
        Me.Panel3.TabIndex = 27
        '
        'Panel31
        '
        Me.Panel31.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel31.Location = New System.Drawing.Point(621, 0)
        Me.Panel31.Name = "Panel31"
        Me.Panel31.Size = New System.Drawing.Size(6, 20)
        Me.Panel31.TabIndex = 28
        '
        'Panel32
        '
        Me.Panel32.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel32.Location = New System.Drawing.Point(0, 0)
        Me.Panel32.Name = "Panel32"
        Me.Panel32.Size = New System.Drawing.Size(6, 20)
        Me.Panel32.TabIndex = 29
        '
        'SplitContainer
        '
        Me.SplitContainer.BackColor = System.Drawing.Color.Gray
        Me.SplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer.Name = "SplitContainer"
        Me.SplitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer.Panel1
        '
        Me.SplitContainer.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.SplitContainer.Panel1.Controls.Add(Me.ctrlFoundList)
        Me.SplitContainer.Panel1.Controls.Add(Me.Panel37)
        Me.SplitContainer.Panel1.Controls.Add(Me.Panel13)
        Me.SplitContainer.Panel1.Controls.Add(Me.Panel7)
        Me.SplitContainer.Panel1.Controls.Add(Me.Panel5)
        Me.SplitContainer.Panel1.Controls.Add(Me.Panel2)
        Me.SplitContainer.Panel1.Controls.Add(Me.Panel1)
        Me.SplitContainer.Panel1.Controls.Add(Me.Panel12)
        '
        'SplitContainer.Panel2
        '
        Me.SplitContainer.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.SplitContainer.Panel2.Controls.Add(Me.ctrlSelList)
        Me.SplitContainer.Panel2.Controls.Add(Me.Panel38)
        Me.SplitContainer.Panel2.Controls.Add(Me.Panel15)
        Me.SplitContainer.Panel2.Controls.Add(Me.Panel14)
        Me.SplitContainer.Panel2.Controls.Add(Me.Panel20)
        Me.SplitContainer.Panel2.Controls.Add(Me.Panel6)
        Me.SplitContainer.Size = New System.Drawing.Size(627, 578)
        Me.SplitContainer.SplitterDistance = 282
        Me.SplitContainer.TabIndex = 63
        '
        'ctrlFoundList
        '
        Me.ctrlFoundList.AllowDrop = True
        Me.ctrlFoundList.AllowUserToAddRows = False
        Me.ctrlFoundList.AllowUserToDeleteRows = False
        Me.ctrlFoundList.AllowUserToResizeColumns = False
        Me.ctrlFoundList.AllowUserToResizeRows = False
        Me.ctrlFoundList.AutoResizeCols = True
        Me.ctrlFoundList.BackgroundColor = System.Drawing.Color.White
        Me.ctrlFoundList.BorderColor = System.Drawing.Color.Gray
        Me.ctrlFoundList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ctrlFoundList.ColorGradientSelection = True
        Me.ctrlFoundList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ctrlFoundList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colCountry})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ctrlFoundList.DefaultCellStyle = DataGridViewCellStyle1
        Me.ctrlFoundList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrlFoundList.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ctrlFoundList.GridColor = System.Drawing.Color.White
        Me.ctrlFoundList.Location = New System.Drawing.Point(6, 90)
        Me.ctrlFoundList.Name = "ctrlFoundList"
        Me.ctrlFoundList.ReadOnly = True
        Me.ctrlFoundList.ResizeColumn = -1
        Me.ctrlFoundList.RowHeadersVisible = False
        Me.ctrlFoundList.RowHeight = 20
        Me.ctrlFoundList.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ctrlFoundList.ScrollPosition = 0
        Me.ctrlFoundList.SelectedKeys = CType(resources.GetObject("ctrlFoundList.SelectedKeys"), System.Collections.ArrayList)
        Me.ctrlFoundList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ctrlFoundList.ShowSubText = False
        Me.ctrlFoundList.Size = New System.Drawing.Size(497, 187)
        Me.ctrlFoundList.SubTextEndColumn = 0
        Me.ctrlFoundList.SubTextHeight = 0
        Me.ctrlFoundList.SubTextMultiline = False
        Me.ctrlFoundList.SubTextPositionY = 0
        Me.ctrlFoundList.SubTextStartColumn = 0
        Me.ctrlFoundList.TabIndex = 56
        Me.ctrlFoundList.VariantRowMarking = False
        '
        'colCountry
        '
        Me.colCountry.HeaderText = "Name"
        Me.colCountry.Name = "colCountry"
        Me.colCountry.ReadOnly = True
        Me.colCountry.Width = 560
        '
        'Panel37
        '
        Me.Panel37.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel37.Location = New System.Drawing.Point(0, 90)
        Me.Panel37.Name = "Panel37"
        Me.Panel37.Size = New System.Drawing.Size(6, 187)
        Me.Panel37.TabIndex = 59
        '
        'Panel13
        '
        Me.Panel13.Controls.Add(Me.btnRight)
        Me.Panel13.Controls.Add(Me.Panel18)
        Me.Panel13.Controls.Add(Me.btnSelPhrase1)
        Me.Panel13.Controls.Add(Me.btnSelAll1)
        Me.Panel13.Controls.Add(Me.Panel42)
        Me.Panel13.Controls.Add(Me.Panel16)
        Me.Panel13.Controls.Add(Me.Panel17)
        Me.Panel13.Controls.Add(Me.Panel28)
        Me.Panel13.Controls.Add(Me.Panel30)
        Me.Panel13.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel13.Location = New System.Drawing.Point(503, 90)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(124, 187)
        Me.Panel13.TabIndex = 58
        '
        'Panel18
        '
        Me.Panel18.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel18.Location = New System.Drawing.Point(12, 64)
        Me.Panel18.Name = "Panel18"
        Me.Panel18.Size = New System.Drawing.Size(106, 20)
        Me.Panel18.TabIndex = 25
        '
        'Panel42
        '
        Me.Panel42.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel42.Location = New System.Drawing.Point(12, 22)
        Me.Panel42.Name = "Panel42"
        Me.Panel42.Size = New System.Drawing.Size(106, 2)
        Me.Panel42.TabIndex = 54
        '
        'Panel16
        '
        Me.Panel16.Controls.Add(Me.lblFoundCount)
        Me.Panel16.Controls.Add(Me.Label7)
        Me.Panel16.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel16.Location = New System.Drawing.Point(12, 173)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(106, 14)
        Me.Panel16.TabIndex = 51
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label7.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Label7.LngId = CType(1050, Long)
        Me.Label7.Location = New System.Drawing.Point(0, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(49, 14)
        Me.Label7.TabIndex = 34
        Me.Label7.Text = "Anzahl"
        '
        'Panel17
        '
        Me.Panel17.Controls.Add(Me.Label4)
        Me.Panel17.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel17.Location = New System.Drawing.Point(12, 0)
        Me.Panel17.Name = "Panel17"
        Me.Panel17.Size = New System.Drawing.Size(106, 22)
        Me.Panel17.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label4.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Label4.LngId = CType(47, Long)
        Me.Label4.Location = New System.Drawing.Point(0, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 14)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Auswahl"
        '
        'Panel28
        '
        Me.Panel28.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel28.Location = New System.Drawing.Point(0, 0)
        Me.Panel28.Name = "Panel28"
        Me.Panel28.Size = New System.Drawing.Size(12, 187)
        Me.Panel28.TabIndex = 52
        '
        'Panel30
        '
        Me.Panel30.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel30.Location = New System.Drawing.Point(118, 0)
        Me.Panel30.Name = "Panel30"
        Me.Panel30.Size = New System.Drawing.Size(6, 187)
        Me.Panel30.TabIndex = 53
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(627, 10)
        Me.Panel1.TabIndex = 57
        '
        'ctrlSelList
        '
        Me.ctrlSelList.AllowDrop = True
        Me.ctrlSelList.AllowUserToAddRows = False
        Me.ctrlSelList.AllowUserToDeleteRows = False
        Me.ctrlSelList.AllowUserToResizeColumns = False
        Me.ctrlSelList.AllowUserToResizeRows = False
        Me.ctrlSelList.AutoResizeCols = True
        Me.ctrlSelList.BackgroundColor = System.Drawing.Color.White
        Me.ctrlSelList.BorderColor = System.Drawing.Color.Gray
        Me.ctrlSelList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ctrlSelList.ColorGradientSelection = True
        Me.ctrlSelList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ctrlSelList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn6})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ctrlSelList.DefaultCellStyle = DataGridViewCellStyle2
        Me.ctrlSelList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrlSelList.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ctrlSelList.GridColor = System.Drawing.Color.White
        Me.ctrlSelList.Location = New System.Drawing.Point(6, 55)
        Me.ctrlSelList.Name = "ctrlSelList"
        Me.ctrlSelList.ReadOnly = True
        Me.ctrlSelList.ResizeColumn = -1
        Me.ctrlSelList.RowHeadersVisible = False
        Me.ctrlSelList.RowHeight = 20
        Me.ctrlSelList.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ctrlSelList.ScrollPosition = 0
        Me.ctrlSelList.SelectedKeys = CType(resources.GetObject("ctrlSelList.SelectedKeys"), System.Collections.ArrayList)
        Me.ctrlSelList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ctrlSelList.ShowSubText = False
        Me.ctrlSelList.Size = New System.Drawing.Size(497, 205)
        Me.ctrlSelList.SubTextEndColumn = 0
        Me.ctrlSelList.SubTextHeight = 0
        Me.ctrlSelList.SubTextMultiline = False
        Me.ctrlSelList.SubTextPositionY = 0
        Me.ctrlSelList.SubTextStartColumn = 0
        Me.ctrlSelList.TabIndex = 60
        Me.ctrlSelList.VariantRowMarking = False
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.Width = 560
        '
        'Panel38
        '
        Me.Panel38.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel38.Location = New System.Drawing.Point(0, 55)
        Me.Panel38.Name = "Panel38"
        Me.Panel38.Size = New System.Drawing.Size(6, 205)
        Me.Panel38.TabIndex = 62
        '
        'Panel15
        '
        Me.Panel15.Controls.Add(Me.btnSelPhrase2)
        Me.Panel15.Controls.Add(Me.btnSelAll2)
        Me.Panel15.Controls.Add(Me.Panel41)
        Me.Panel15.Controls.Add(Me.Panel21)
        Me.Panel15.Controls.Add(Me.Panel22)
        Me.Panel15.Controls.Add(Me.btnRemSel2)
        Me.Panel15.Controls.Add(Me.Panel26)
        Me.Panel15.Controls.Add(Me.Panel27)
        Me.Panel15.Controls.Add(Me.Panel29)
        Me.Panel15.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel15.Location = New System.Drawing.Point(503, 55)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Size = New System.Drawing.Size(124, 205)
        Me.Panel15.TabIndex = 61
        '
        'Panel41
        '
        Me.Panel41.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel41.Location = New System.Drawing.Point(12, 62)
        Me.Panel41.Name = "Panel41"
        Me.Panel41.Size = New System.Drawing.Size(106, 2)
        Me.Panel41.TabIndex = 1
        '
        'Panel21
        '
        Me.Panel21.Controls.Add(Me.lblSelCount)
        Me.Panel21.Controls.Add(Me.Label6)
        Me.Panel21.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel21.Location = New System.Drawing.Point(12, 191)
        Me.Panel21.Name = "Panel21"
        Me.Panel21.Size = New System.Drawing.Size(106, 14)
        Me.Panel21.TabIndex = 32
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label6.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Label6.LngId = CType(1050, Long)
        Me.Label6.Location = New System.Drawing.Point(0, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(49, 14)
        Me.Label6.TabIndex = 33
        Me.Label6.Text = "Anzahl"
        '
        'Panel22
        '
        Me.Panel22.Controls.Add(Me.Label5)
        Me.Panel22.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel22.Location = New System.Drawing.Point(12, 42)
        Me.Panel22.Name = "Panel22"
        Me.Panel22.Size = New System.Drawing.Size(106, 20)
        Me.Panel22.TabIndex = 2
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label5.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Label5.LngId = CType(47, Long)
        Me.Label5.Location = New System.Drawing.Point(0, 6)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 14)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Auswahl"
        '
        'Panel26
        '
        Me.Panel26.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel26.Location = New System.Drawing.Point(12, 0)
        Me.Panel26.Name = "Panel26"
        Me.Panel26.Size = New System.Drawing.Size(106, 22)
        Me.Panel26.TabIndex = 33
        '
        'Panel27
        '
        Me.Panel27.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel27.Location = New System.Drawing.Point(0, 0)
        Me.Panel27.Name = "Panel27"
        Me.Panel27.Size = New System.Drawing.Size(12, 205)
        Me.Panel27.TabIndex = 34
        '
        'Panel29
        '
        Me.Panel29.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel29.Location = New System.Drawing.Point(118, 0)
        Me.Panel29.Name = "Panel29"
        Me.Panel29.Size = New System.Drawing.Size(6, 205)
        Me.Panel29.TabIndex = 35
        '
        'FormAssInvX
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(627, 578)
        Me.Controls.Add(Me.SplitContainer)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimumSize = New System.Drawing.Size(616, 523)
        Me.Name = "FormAssInvX"
        Me.Text = "title"
        CType(Me.btnRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnOk, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnSelPhrase1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnSelAll1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnRemSel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnSelPhrase2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnSelAll2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel14.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel24.ResumeLayout(False)
        Me.Panel24.PerformLayout()
        Me.Panel11.ResumeLayout(False)
        Me.Panel11.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel23.ResumeLayout(False)
        Me.Panel25.ResumeLayout(False)
        Me.Panel25.PerformLayout()
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.SplitContainer.Panel1.ResumeLayout(False)
        Me.SplitContainer.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer.ResumeLayout(False)
        CType(Me.ctrlFoundList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel13.ResumeLayout(False)
        Me.Panel16.ResumeLayout(False)
        Me.Panel16.PerformLayout()
        Me.Panel17.ResumeLayout(False)
        Me.Panel17.PerformLayout()
        CType(Me.ctrlSelList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel15.ResumeLayout(False)
        Me.Panel21.ResumeLayout(False)
        Me.Panel21.PerformLayout()
        Me.Panel22.ResumeLayout(False)
        Me.Panel22.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnRight As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents btnOk As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents btnCancel As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents ctrlSelList As AssInvKdLsView
    Friend WithEvents fltSel As RentaRia.DataGridViewColumnFilter
    Friend WithEvents ctrlFoundList As AssInvKdLsView
    Friend WithEvents colCountry As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As LngSelect.LocalisedControls.Label
    Friend WithEvents fltFound As RentaRia.DataGridViewColumnFilter
    Friend WithEvents Label1 As LngSelect.LocalisedControls.Label
    Friend WithEvents lblTopList As LngSelect.LocalisedControls.Label
    Friend WithEvents lblFoundCount As LngSelect.LocalisedControls.Label
    Friend WithEvents btnSelPhrase1 As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents btnSelAll1 As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents lblAllEtys As LngSelect.LocalisedControls.Label
    Friend WithEvents btnSelPhrase2 As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents btnRemSel2 As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents btnSelAll2 As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents lblSelCount As LngSelect.LocalisedControls.Label
    Friend WithEvents btnSearch As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents Panel14 As System.Windows.Forms.Panel
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel20 As System.Windows.Forms.Panel
    Friend WithEvents Panel19 As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel23 As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel13 As System.Windows.Forms.Panel
    Friend WithEvents Panel15 As System.Windows.Forms.Panel
    Friend WithEvents Panel18 As System.Windows.Forms.Panel
    Friend WithEvents Panel17 As System.Windows.Forms.Panel
    Friend WithEvents Label4 As LngSelect.LocalisedControls.Label
    Friend WithEvents Panel22 As System.Windows.Forms.Panel
    Friend WithEvents Label5 As LngSelect.LocalisedControls.Label
    Friend WithEvents Panel16 As System.Windows.Forms.Panel
    Friend WithEvents Panel21 As System.Windows.Forms.Panel
    Friend WithEvents Panel24 As System.Windows.Forms.Panel
    Friend WithEvents Panel25 As System.Windows.Forms.Panel
    Friend WithEvents Panel26 As System.Windows.Forms.Panel
    Friend WithEvents Label6 As LngSelect.LocalisedControls.Label
    Friend WithEvents Label7 As LngSelect.LocalisedControls.Label
    Friend WithEvents Panel34 As System.Windows.Forms.Panel
    Friend WithEvents Panel35 As System.Windows.Forms.Panel
    Friend WithEvents Panel33 As System.Windows.Forms.Panel
    Friend WithEvents Panel31 As System.Windows.Forms.Panel
    Friend WithEvents Panel32 As System.Windows.Forms.Panel
    Friend WithEvents Panel28 As System.Windows.Forms.Panel
    Friend WithEvents Panel30 As System.Windows.Forms.Panel
    Friend WithEvents Panel27 As System.Windows.Forms.Panel
    Friend WithEvents Panel29 As System.Windows.Forms.Panel
    Friend WithEvents Panel36 As System.Windows.Forms.Panel
    Friend WithEvents Panel40 As System.Windows.Forms.Panel
    Friend WithEvents Panel39 As System.Windows.Forms.Panel
    Friend WithEvents Panel37 As System.Windows.Forms.Panel
    Friend WithEvents Panel38 As System.Windows.Forms.Panel
    Friend WithEvents txtSrchExmpl As System.Windows.Forms.TextBox
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents Panel42 As System.Windows.Forms.Panel
    Friend WithEvents Panel41 As System.Windows.Forms.Panel
End Class
