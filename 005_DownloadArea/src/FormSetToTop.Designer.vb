<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSetToTop
    Inherits Common.Forms.SipSimpleForm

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
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewRowExt2 As RentaRia.DataGridViewRowExt = New RentaRia.DataGridViewRowExt()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewRowExt3 As RentaRia.DataGridViewRowExt = New RentaRia.DataGridViewRowExt()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tlpLeft = New System.Windows.Forms.TableLayoutPanel()
        Me.lblAllEtys = New RentaRia.LabelExt()
        Me.ctrlCCList = New RentaRia.DataGridViewExt()
        Me.colCC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCountry = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblTopList = New RentaRia.LabelExt()
        Me.ctrlTopList = New RentaRia.DataGridViewExt()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CountryColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnRight = New RentaRia.ButtonExt()
        Me.btnLeft = New RentaRia.ButtonExt()
        Me.btnCancel = New RentaRia.ButtonExt()
        Me.btnOk = New RentaRia.ButtonExt()
        Me.btnBottom = New RentaRia.ButtonExt()
        Me.btnDown = New RentaRia.ButtonExt()
        Me.btnUp = New RentaRia.ButtonExt()
        Me.btnTop = New RentaRia.ButtonExt()
        Me.tlpLeft.SuspendLayout()
        CType(Me.ctrlCCList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctrlTopList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "CC"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.Width = 30
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "CC"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Width = 30
        '
        'tlpLeft
        '
        Me.tlpLeft.ColumnCount = 6
        Me.tlpLeft.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 45.0!))
        Me.tlpLeft.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.tlpLeft.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 21.0!))
        Me.tlpLeft.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.tlpLeft.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.tlpLeft.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.tlpLeft.Controls.Add(Me.lblAllEtys, 0, 0)
        Me.tlpLeft.Controls.Add(Me.ctrlCCList, 0, 1)
        Me.tlpLeft.Controls.Add(Me.lblTopList, 2, 0)
        Me.tlpLeft.Controls.Add(Me.ctrlTopList, 2, 1)
        Me.tlpLeft.Controls.Add(Me.btnRight, 1, 2)
        Me.tlpLeft.Controls.Add(Me.btnLeft, 1, 1)
        Me.tlpLeft.Controls.Add(Me.btnCancel, 4, 6)
        Me.tlpLeft.Controls.Add(Me.btnOk, 3, 6)
        Me.tlpLeft.Controls.Add(Me.btnBottom, 5, 4)
        Me.tlpLeft.Controls.Add(Me.btnDown, 5, 3)
        Me.tlpLeft.Controls.Add(Me.btnUp, 5, 2)
        Me.tlpLeft.Controls.Add(Me.btnTop, 5, 1)
        Me.tlpLeft.Location = New System.Drawing.Point(0, 0)
        Me.tlpLeft.MinimumSize = New System.Drawing.Size(400, 250)
        Me.tlpLeft.Name = "tlpLeft"
        Me.tlpLeft.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.tlpLeft.RowCount = 7
        Me.tlpLeft.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.tlpLeft.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 8.0!))
        Me.tlpLeft.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 8.0!))
        Me.tlpLeft.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 8.0!))
        Me.tlpLeft.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 8.0!))
        Me.tlpLeft.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 55.0!))
        Me.tlpLeft.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 8.0!))
        Me.tlpLeft.Size = New System.Drawing.Size(884, 468)
        Me.tlpLeft.TabIndex = 27
        '
        'lblAllEtys
        '
        Me.lblAllEtys.AutoSize = True
        Me.lblAllEtys.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblAllEtys.Location = New System.Drawing.Point(13, 5)
        Me.lblAllEtys.Name = "lblAllEtys"
        Me.lblAllEtys.Size = New System.Drawing.Size(382, 20)
        Me.lblAllEtys.TabIndex = 25
        Me.lblAllEtys.Text = "All Entrys"
        '
        'ctrlCCList
        '
        Me.ctrlCCList.AllowDrop = True
        Me.ctrlCCList.AllowUserToAddRows = False
        Me.ctrlCCList.AllowUserToDeleteRows = False
        Me.ctrlCCList.AllowUserToResizeColumns = False
        Me.ctrlCCList.AllowUserToResizeRows = False
        Me.ctrlCCList.BackgroundColor = System.Drawing.Color.White
        Me.ctrlCCList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ctrlCCList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ctrlCCList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colCC, Me.colCountry})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ctrlCCList.DefaultCellStyle = DataGridViewCellStyle3
        Me.ctrlCCList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrlCCList.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ctrlCCList.GridColor = System.Drawing.Color.White
        Me.ctrlCCList.Location = New System.Drawing.Point(13, 30)
        Me.ctrlCCList.Name = "ctrlCCList"
        Me.ctrlCCList.ReadOnly = True
        Me.ctrlCCList.RowHeadersVisible = False
        Me.tlpLeft.SetRowSpan(Me.ctrlCCList, 5)
        DataGridViewRowExt2.Height = 28
        DataGridViewRowExt2.Key = CType(-1, Long)
        DataGridViewRowExt2.UniqueKey = Nothing
        Me.ctrlCCList.RowTemplate = DataGridViewRowExt2
        Me.ctrlCCList.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ctrlCCList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ctrlCCList.Size = New System.Drawing.Size(382, 389)
        Me.ctrlCCList.TabIndex = 27
        '
        'colCC
        '
        Me.colCC.HeaderText = "CC"
        Me.colCC.Name = "colCC"
        Me.colCC.ReadOnly = True
        Me.colCC.Width = 60
        '
        'colCountry
        '
        Me.colCountry.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colCountry.Name = "colCountry"
        Me.colCountry.ReadOnly = True
        '
        'lblTopList
        '
        Me.lblTopList.AutoSize = True
        Me.lblTopList.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTopList.Location = New System.Drawing.Point(444, 5)
        Me.lblTopList.Name = "lblTopList"
        Me.lblTopList.Size = New System.Drawing.Size(175, 20)
        Me.lblTopList.TabIndex = 26
        Me.lblTopList.Text = "Top List Selection"
        '
        'ctrlTopList
        '
        Me.ctrlTopList.AllowDrop = True
        Me.ctrlTopList.AllowUserToAddRows = False
        Me.ctrlTopList.AllowUserToDeleteRows = False
        Me.ctrlTopList.AllowUserToResizeColumns = False
        Me.ctrlTopList.AllowUserToResizeRows = False
        Me.ctrlTopList.BackgroundColor = System.Drawing.Color.White
        Me.ctrlTopList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ctrlTopList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ctrlTopList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn5, Me.CountryColumn})
        Me.tlpLeft.SetColumnSpan(Me.ctrlTopList, 3)
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ctrlTopList.DefaultCellStyle = DataGridViewCellStyle4
        Me.ctrlTopList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrlTopList.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ctrlTopList.GridColor = System.Drawing.Color.White
        Me.ctrlTopList.Location = New System.Drawing.Point(444, 30)
        Me.ctrlTopList.Name = "ctrlTopList"
        Me.ctrlTopList.ReadOnly = True
        Me.ctrlTopList.RowHeadersVisible = False
        Me.tlpLeft.SetRowSpan(Me.ctrlTopList, 5)
        DataGridViewRowExt3.Height = 28
        DataGridViewRowExt3.Key = CType(-1, Long)
        DataGridViewRowExt3.UniqueKey = Nothing
        Me.ctrlTopList.RowTemplate = DataGridViewRowExt3
        Me.ctrlTopList.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ctrlTopList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ctrlTopList.Size = New System.Drawing.Size(381, 389)
        Me.ctrlTopList.TabIndex = 29
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "CC"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Width = 60
        '
        'CountryColumn
        '
        Me.CountryColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.CountryColumn.Name = "CountryColumn"
        Me.CountryColumn.ReadOnly = True
        '
        'btnRight
        '
        Me.btnRight.BackColor = System.Drawing.Color.Transparent
        Me.btnRight.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnRight.Image = Global.DownloadArea.My.Resources.Resources.ArrowRight
        Me.btnRight.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRight.Location = New System.Drawing.Point(401, 66)
        Me.btnRight.MinimumSize = New System.Drawing.Size(23, 20)
        Me.btnRight.Name = "btnRight"
        Me.btnRight.Size = New System.Drawing.Size(37, 26)
        Me.btnRight.TabIndex = 18
        Me.btnRight.ReadState = RentaRia.ButtonExt.BtnState.Empty
        Me.btnRight.TooltipText = ""
        Me.btnRight.UseVisualStyleBackColor = False
        '
        'btnLeft
        '
        Me.btnLeft.BackColor = System.Drawing.Color.Transparent
        Me.btnLeft.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnLeft.Image = Global.DownloadArea.My.Resources.Resources.ArrowLeft
        Me.btnLeft.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnLeft.Location = New System.Drawing.Point(401, 30)
        Me.btnLeft.MinimumSize = New System.Drawing.Size(23, 20)
        Me.btnLeft.Name = "btnLeft"
        Me.btnLeft.Size = New System.Drawing.Size(37, 26)
        Me.btnLeft.TabIndex = 19
        Me.btnLeft.ReadState = RentaRia.ButtonExt.BtnState.Empty
        Me.btnLeft.TooltipText = ""
        Me.btnLeft.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(728, 425)
        Me.btnCancel.MinimumSize = New System.Drawing.Size(23, 20)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(97, 26)
        Me.btnCancel.TabIndex = 24
        Me.btnCancel.ReadState = RentaRia.ButtonExt.BtnState.Empty
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.TooltipText = ""
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.Color.Transparent
        Me.btnOk.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOk.Location = New System.Drawing.Point(625, 425)
        Me.btnOk.MinimumSize = New System.Drawing.Size(23, 20)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(97, 26)
        Me.btnOk.TabIndex = 23
        Me.btnOk.ReadState = RentaRia.ButtonExt.BtnState.Empty
        Me.btnOk.Text = "OK"
        Me.btnOk.TooltipText = ""
        Me.btnOk.UseVisualStyleBackColor = False
        '
        'btnBottom
        '
        Me.btnBottom.BackColor = System.Drawing.Color.Transparent
        Me.btnBottom.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnBottom.Image = Global.DownloadArea.My.Resources.Resources.ArrowDownF1
        Me.btnBottom.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnBottom.Location = New System.Drawing.Point(831, 138)
        Me.btnBottom.MinimumSize = New System.Drawing.Size(23, 20)
        Me.btnBottom.Name = "btnBottom"
        Me.btnBottom.Size = New System.Drawing.Size(40, 26)
        Me.btnBottom.TabIndex = 25
        Me.btnBottom.ReadState = RentaRia.ButtonExt.BtnState.Empty
        Me.btnBottom.TooltipText = ""
        Me.btnBottom.UseVisualStyleBackColor = False
        '
        'btnDown
        '
        Me.btnDown.BackColor = System.Drawing.Color.Transparent
        Me.btnDown.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnDown.Image = Global.DownloadArea.My.Resources.Resources.ArrowDown1
        Me.btnDown.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDown.Location = New System.Drawing.Point(831, 102)
        Me.btnDown.MinimumSize = New System.Drawing.Size(23, 20)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(40, 26)
        Me.btnDown.TabIndex = 24
        Me.btnDown.ReadState = RentaRia.ButtonExt.BtnState.Empty
        Me.btnDown.TooltipText = ""
        Me.btnDown.UseVisualStyleBackColor = False
        '
        'btnUp
        '
        Me.btnUp.BackColor = System.Drawing.Color.Transparent
        Me.btnUp.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnUp.Image = Global.DownloadArea.My.Resources.Resources.ArrowUp1
        Me.btnUp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnUp.Location = New System.Drawing.Point(831, 66)
        Me.btnUp.MinimumSize = New System.Drawing.Size(23, 20)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(40, 26)
        Me.btnUp.TabIndex = 23
        Me.btnUp.ReadState = RentaRia.ButtonExt.BtnState.Empty
        Me.btnUp.TooltipText = ""
        Me.btnUp.UseVisualStyleBackColor = False
        '
        'btnTop
        '
        Me.btnTop.BackColor = System.Drawing.Color.Transparent
        Me.btnTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnTop.Image = Global.DownloadArea.My.Resources.Resources.ArrowUpF1
        Me.btnTop.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnTop.Location = New System.Drawing.Point(831, 30)
        Me.btnTop.MinimumSize = New System.Drawing.Size(23, 20)
        Me.btnTop.Name = "btnTop"
        Me.btnTop.Size = New System.Drawing.Size(40, 26)
        Me.btnTop.TabIndex = 22
        Me.btnTop.ReadState = RentaRia.ButtonExt.BtnState.Empty
        Me.btnTop.TooltipText = ""
        Me.btnTop.UseVisualStyleBackColor = False
        '
        'FormSetToTop
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(884, 468)
        Me.Controls.Add(Me.tlpLeft)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(450, 250)
        Me.Name = "FormSetToTop"
        Me.tlpLeft.ResumeLayout(False)
        Me.tlpLeft.PerformLayout()
        CType(Me.ctrlCCList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctrlTopList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CountryColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ctrlCCList As RentaRia.DataGridViewExt
    Friend WithEvents btnOk As RentaRia.ButtonExt
    Friend WithEvents lblAllEtys As RentaRia.LabelExt
    Friend WithEvents btnLeft As RentaRia.ButtonExt
    Friend WithEvents btnRight As RentaRia.ButtonExt
    Friend WithEvents ctrlTopList As RentaRia.DataGridViewExt
    Friend WithEvents btnBottom As RentaRia.ButtonExt
    Friend WithEvents btnDown As RentaRia.ButtonExt
    Friend WithEvents btnUp As RentaRia.ButtonExt
    Friend WithEvents btnTop As RentaRia.ButtonExt
    Friend WithEvents btnCancel As RentaRia.ButtonExt
    Friend WithEvents lblTopList As RentaRia.LabelExt
    Friend WithEvents tlpLeft As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents colCC As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCountry As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
