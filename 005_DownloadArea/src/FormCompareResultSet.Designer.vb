<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCompareResultSet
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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblLegend = New LngSelect.LocalisedControls.Label()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblResultList = New LngSelect.LocalisedControls.Label()
        Me.lblDrag = New LngSelect.LocalisedControls.Label()
        Me.lblResult = New LngSelect.LocalisedControls.Label()
        Me.btnOPEN = New DownloadArea.ResultSetSelectButton()
        Me.btnNOT2 = New DownloadArea.ResultSetSelectButton()
        Me.btnNOT1 = New DownloadArea.ResultSetSelectButton()
        Me.btnAND = New DownloadArea.ResultSetSelectButton()
        Me.btnOR = New DownloadArea.ResultSetSelectButton()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnOPEN, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnNOT2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnNOT1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnAND, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnOR, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lblLegend)
        Me.Panel1.Controls.Add(Me.PictureBox3)
        Me.Panel1.Controls.Add(Me.PictureBox2)
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Controls.Add(Me.lblResultList)
        Me.Panel1.Controls.Add(Me.lblDrag)
        Me.Panel1.Controls.Add(Me.lblResult)
        Me.Panel1.Location = New System.Drawing.Point(14, 128)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(780, 175)
        Me.Panel1.TabIndex = 5
        '
        'lblLegend
        '
        Me.lblLegend.AutoSize = True
        Me.lblLegend.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblLegend.LngId = 2527
        Me.lblLegend.Location = New System.Drawing.Point(3, 11)
        Me.lblLegend.Name = "lblLegend"
        Me.lblLegend.Size = New System.Drawing.Size(45, 13)
        Me.lblLegend.TabIndex = 6
        Me.lblLegend.Text = "legend"
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = My.Resources.Resources.dragdrop
        Me.PictureBox3.Location = New System.Drawing.Point(58, 82)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(35, 30)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox3.TabIndex = 5
        Me.PictureBox3.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.set_3
        Me.PictureBox2.Location = New System.Drawing.Point(52, 41)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(41, 35)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 4
        Me.PictureBox2.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.blue
        Me.PictureBox1.Location = New System.Drawing.Point(58, 118)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(35, 30)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 3
        Me.PictureBox1.TabStop = False
        '
        'lblResultList
        '
        Me.lblResultList.AutoSize = True
        Me.lblResultList.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblResultList.LngId = 2528
        Me.lblResultList.Location = New System.Drawing.Point(106, 63)
        Me.lblResultList.Name = "lblResultList"
        Me.lblResultList.Size = New System.Drawing.Size(173, 13)
        Me.lblResultList.TabIndex = 2
        Me.lblResultList.Text = "currently displayed result set"
        '
        'lblDrag
        '
        Me.lblDrag.AutoSize = True
        Me.lblDrag.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblDrag.LngId = 2529
        Me.lblDrag.Location = New System.Drawing.Point(106, 99)
        Me.lblDrag.Name = "lblDrag"
        Me.lblDrag.Size = New System.Drawing.Size(273, 13)
        Me.lblDrag.TabIndex = 1
        Me.lblDrag.Text = "dragged in results, lists, searches, numbers,..."
        '
        'lblResult
        '
        Me.lblResult.AutoSize = True
        Me.lblResult.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblResult.LngId = 2530
        Me.lblResult.Location = New System.Drawing.Point(106, 135)
        Me.lblResult.Name = "lblResult"
        Me.lblResult.Size = New System.Drawing.Size(109, 13)
        Me.lblResult.TabIndex = 0
        Me.lblResult.Text = "the new result set"
        '
        'btnOPEN
        '
        Me.btnOPEN.AllowDrag = False
        Me.btnOPEN.BackColor = System.Drawing.Color.Transparent
        Me.btnOPEN.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnOPEN.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnOPEN.ButtonText = "OPEN"
        Me.btnOPEN.Checked = False
        Me.btnOPEN.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnOPEN.DrawEdge = False
        Me.btnOPEN.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnOPEN.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnOPEN.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOPEN.GlowEnabled = False
        Me.btnOPEN.Image = My.Resources.Resources.Open1
        Me.btnOPEN.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.center
        Me.btnOPEN.LngId = 0
        Me.btnOPEN.Location = New System.Drawing.Point(13, 12)
        Me.btnOPEN.Name = "btnOPEN"
        Me.btnOPEN.PaintBorder = True
        Me.btnOPEN.ShowFocus = True
        Me.btnOPEN.Size = New System.Drawing.Size(117, 100)
        Me.btnOPEN.TabIndex = 4
        Me.btnOPEN.Text = "OPEN"
        Me.btnOPEN.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.btnOPEN.ToolTip = ""
        Me.btnOPEN.UseFixedBackColor = True
        '
        'btnNOT2
        '
        Me.btnNOT2.AllowDrag = False
        Me.btnNOT2.BackColor = System.Drawing.Color.Transparent
        Me.btnNOT2.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnNOT2.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnNOT2.ButtonText = "NOT"
        Me.btnNOT2.Checked = False
        Me.btnNOT2.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnNOT2.DrawEdge = False
        Me.btnNOT2.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnNOT2.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnNOT2.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNOT2.GlowEnabled = False
        Me.btnNOT2.Image = My.Resources.Resources.Not2
        Me.btnNOT2.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.center
        Me.btnNOT2.LngId = 0
        Me.btnNOT2.Location = New System.Drawing.Point(634, 12)
        Me.btnNOT2.Name = "btnNOT2"
        Me.btnNOT2.PaintBorder = True
        Me.btnNOT2.ShowFocus = True
        Me.btnNOT2.Size = New System.Drawing.Size(160, 100)
        Me.btnNOT2.TabIndex = 3
        Me.btnNOT2.Text = "NOT"
        Me.btnNOT2.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.btnNOT2.ToolTip = ""
        Me.btnNOT2.UseFixedBackColor = True
        '
        'btnNOT1
        '
        Me.btnNOT1.AllowDrag = False
        Me.btnNOT1.BackColor = System.Drawing.Color.Transparent
        Me.btnNOT1.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnNOT1.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnNOT1.ButtonText = "NOT"
        Me.btnNOT1.Checked = False
        Me.btnNOT1.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnNOT1.DrawEdge = False
        Me.btnNOT1.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnNOT1.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnNOT1.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNOT1.GlowEnabled = False
        Me.btnNOT1.Image = My.Resources.Resources.Not1
        Me.btnNOT1.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.center
        Me.btnNOT1.LngId = 0
        Me.btnNOT1.Location = New System.Drawing.Point(468, 12)
        Me.btnNOT1.Name = "btnNOT1"
        Me.btnNOT1.PaintBorder = True
        Me.btnNOT1.ShowFocus = True
        Me.btnNOT1.Size = New System.Drawing.Size(160, 100)
        Me.btnNOT1.TabIndex = 2
        Me.btnNOT1.Text = "NOT"
        Me.btnNOT1.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.btnNOT1.ToolTip = ""
        Me.btnNOT1.UseFixedBackColor = True
        '
        'btnAND
        '
        Me.btnAND.AllowDrag = False
        Me.btnAND.BackColor = System.Drawing.Color.Transparent
        Me.btnAND.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnAND.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnAND.ButtonText = "AND"
        Me.btnAND.Checked = False
        Me.btnAND.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnAND.DrawEdge = False
        Me.btnAND.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnAND.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnAND.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAND.GlowEnabled = False
        Me.btnAND.Image = My.Resources.Resources.And1
        Me.btnAND.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.center
        Me.btnAND.LngId = 0
        Me.btnAND.Location = New System.Drawing.Point(302, 12)
        Me.btnAND.Name = "btnAND"
        Me.btnAND.PaintBorder = True
        Me.btnAND.ShowFocus = True
        Me.btnAND.Size = New System.Drawing.Size(160, 100)
        Me.btnAND.TabIndex = 1
        Me.btnAND.Text = "AND"
        Me.btnAND.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.btnAND.ToolTip = ""
        Me.btnAND.UseFixedBackColor = True
        '
        'btnOR
        '
        Me.btnOR.AllowDrag = False
        Me.btnOR.BackColor = System.Drawing.Color.Transparent
        Me.btnOR.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnOR.ButtonStyle = CType(1024, Common.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnOR.ButtonText = "OR"
        Me.btnOR.Checked = False
        Me.btnOR.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnOR.DrawEdge = False
        Me.btnOR.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnOR.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnOR.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOR.GlowEnabled = False
        Me.btnOR.Image = My.Resources.Resources.Or1
        Me.btnOR.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.center
        Me.btnOR.LngId = 0
        Me.btnOR.Location = New System.Drawing.Point(136, 12)
        Me.btnOR.Name = "btnOR"
        Me.btnOR.PaintBorder = True
        Me.btnOR.ShowFocus = True
        Me.btnOR.Size = New System.Drawing.Size(160, 100)
        Me.btnOR.TabIndex = 0
        Me.btnOR.Text = "OR"
        Me.btnOR.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.center
        Me.btnOR.ToolTip = ""
        Me.btnOR.UseFixedBackColor = True
        '
        'FormCompareResultSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(810, 315)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnOPEN)
        Me.Controls.Add(Me.btnNOT2)
        Me.Controls.Add(Me.btnNOT1)
        Me.Controls.Add(Me.btnAND)
        Me.Controls.Add(Me.btnOR)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FormCompareResultSet"
        Me.RememberPosition = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.TaskProgressVal = 50
        Me.Text = "Compare Result"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnOPEN, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnNOT2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnNOT1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnAND, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnOR, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnOR As DownloadArea.ResultSetSelectButton
    Friend WithEvents btnAND As DownloadArea.ResultSetSelectButton
    Friend WithEvents btnNOT1 As DownloadArea.ResultSetSelectButton
    Friend WithEvents btnNOT2 As DownloadArea.ResultSetSelectButton
    Friend WithEvents btnOPEN As DownloadArea.ResultSetSelectButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblResultList As LngSelect.LocalisedControls.Label
    Friend WithEvents lblDrag As LngSelect.LocalisedControls.Label
    Friend WithEvents lblResult As LngSelect.LocalisedControls.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblLegend As LngSelect.LocalisedControls.Label
End Class
