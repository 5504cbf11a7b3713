Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MosaicView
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
        Me.btnMinus = New Common.Controls.SipToolStripButtonControl()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnPlus = New Common.Controls.SipToolStripButtonControl()
        Me.pnlMosaic = New System.Windows.Forms.FlowLayoutPanel()
        Me.Panel1.SuspendLayout()
        CType(Me.btnMinus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnPlus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.btnMinus)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.btnPlus)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 465)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(495, 20)
        Me.Panel1.TabIndex = 0
        '
        'btnMinus
        '
        Me.btnMinus.AllowDrag = False
        Me.btnMinus.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnMinus.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnMinus.ButtonStyle = SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnMinus.ButtonText = "-"
        Me.btnMinus.Checked = False
        Me.btnMinus.ColorStyle = Constants.Colors.ColorStyle.blue
        Me.btnMinus.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnMinus.DrawEdge = True
        Me.btnMinus.FixedBackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnMinus.FixedMStat = Constants.MouseState.none
        Me.btnMinus.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.btnMinus.GlowEnabled = False
        Me.btnMinus.Image = Nothing
        Me.btnMinus.ImageAlign = SipSimpleButton.SipButtonImageAlign.left
        Me.btnMinus.IsForToolStrip = True
        Me.btnMinus.Location = New System.Drawing.Point(30, 0)
        Me.btnMinus.Name = "btnMinus"
        Me.btnMinus.PaintBorder = True
        Me.btnMinus.ShowFocus = True
        Me.btnMinus.Size = New System.Drawing.Size(20, 20)
        Me.btnMinus.TabIndex = 1
        Me.btnMinus.Text = "-"
        Me.btnMinus.TextAlign = SipSimpleButton.SipButtonTextAlign.center
        Me.btnMinus.ToolTip = ""
        Me.btnMinus.UseFixedBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel2.Location = New System.Drawing.Point(20, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(10, 20)
        Me.Panel2.TabIndex = 2
        '
        'btnPlus
        '
        Me.btnPlus.AllowDrag = False
        Me.btnPlus.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnPlus.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnPlus.ButtonStyle = SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnPlus.ButtonText = "+"
        Me.btnPlus.Checked = False
        Me.btnPlus.ColorStyle = Constants.Colors.ColorStyle.blue
        Me.btnPlus.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnPlus.DrawEdge = True
        Me.btnPlus.FixedBackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnPlus.FixedMStat = Constants.MouseState.none
        Me.btnPlus.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.btnPlus.GlowEnabled = False
        Me.btnPlus.Image = Nothing
        Me.btnPlus.ImageAlign = SipSimpleButton.SipButtonImageAlign.left
        Me.btnPlus.IsForToolStrip = True
        Me.btnPlus.Location = New System.Drawing.Point(0, 0)
        Me.btnPlus.Name = "btnPlus"
        Me.btnPlus.PaintBorder = True
        Me.btnPlus.ShowFocus = True
        Me.btnPlus.Size = New System.Drawing.Size(20, 20)
        Me.btnPlus.TabIndex = 0
        Me.btnPlus.Text = "+"
        Me.btnPlus.TextAlign = SipSimpleButton.SipButtonTextAlign.center
        Me.btnPlus.ToolTip = ""
        Me.btnPlus.UseFixedBackColor = True
        '
        'pnlMosaic
        '
        Me.pnlMosaic.AutoScroll = True
        Me.pnlMosaic.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMosaic.Location = New System.Drawing.Point(0, 0)
        Me.pnlMosaic.Name = "pnlMosaic"
        Me.pnlMosaic.Size = New System.Drawing.Size(495, 465)
        Me.pnlMosaic.TabIndex = 1
        '
        'MosaicView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.pnlMosaic)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "MosaicView"
        Me.Size = New System.Drawing.Size(495, 485)
        Me.Panel1.ResumeLayout(False)
        CType(Me.btnMinus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnPlus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btnMinus As Common.Controls.SipToolStripButtonControl
    Friend WithEvents btnPlus As Common.Controls.SipToolStripButtonControl
    Friend WithEvents pnlMosaic As System.Windows.Forms.FlowLayoutPanel

End Class
End Namespace
