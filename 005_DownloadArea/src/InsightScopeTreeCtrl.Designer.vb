<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InsightScopeTreeCtrl
  Inherits System.Windows.Forms.UserControl

  'UserControl overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InsightScopeTreeCtrl))
    Me.PnlTreeContainer = New System.Windows.Forms.Panel()
    Me.TlbCmdBar = New System.Windows.Forms.ToolStrip()
    Me.TsbHide = New System.Windows.Forms.ToolStripButton()
    Me.SuspendLayout()
    '
    'PnlTreeContainer
    '
    Me.PnlTreeContainer.AutoScroll = True
    Me.PnlTreeContainer.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PnlTreeContainer.Location = New System.Drawing.Point(0, 0)
    Me.PnlTreeContainer.Margin = New System.Windows.Forms.Padding(0)
    Me.PnlTreeContainer.Name = "PnlTreeContainer"
    Me.PnlTreeContainer.Size = New System.Drawing.Size(400, 150)
    Me.PnlTreeContainer.TabIndex = 0
    '
    'TlbCmdBar
    '
    Me.TlbCmdBar.CanOverflow = False
    Me.TlbCmdBar.Dock = System.Windows.Forms.DockStyle.Top
    Me.TlbCmdBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
    Me.TlbCmdBar.ImageScalingSize = New System.Drawing.Size(22, 22)
    Me.TlbCmdBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsbHide})
    Me.TlbCmdBar.Location = New System.Drawing.Point(0, 0)
    Me.TlbCmdBar.Name = "TlbCmdBar"
    Me.TlbCmdBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
    Me.TlbCmdBar.Size = New System.Drawing.Size(400, 25)
    Me.TlbCmdBar.TabIndex = 13
    '
    'TsbHide
    '
    Me.TsbHide.CheckOnClick = True
    Me.TsbHide.Image = CType(resources.GetObject("TsbHide.Image"), System.Drawing.Image)
    Me.TsbHide.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TsbHide.Name = "TsbHide"
    Me.TsbHide.Size = New System.Drawing.Size(23, 22)
    '
    'InsightScopeTreeCtrl
    '
    Me.AllowDrop = True
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.BackColor = System.Drawing.Color.LightGray
    Me.Controls.Add(Me.PnlTreeContainer)
    Me.Controls.Add(Me.TlbCmdBar)
    Me.Margin = New System.Windows.Forms.Padding(0)
    Me.Name = "InsightScopeTreeCtrl"
    Me.Size = New System.Drawing.Size(400, 150)
    Me.TlbCmdBar.ResumeLayout(False)
    Me.TlbCmdBar.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Private WithEvents TlbCmdBar As System.Windows.Forms.ToolStrip
  Private WithEvents TsbHide As System.Windows.Forms.ToolStripButton
  Private WithEvents PnlTreeContainer As System.Windows.Forms.Panel

End Class
