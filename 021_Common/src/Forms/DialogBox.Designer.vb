Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DialogBox
    Inherits SipSimpleForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogBox))
        Me.pnlLeftBar = New System.Windows.Forms.Panel()
        Me.pnlTopBar = New System.Windows.Forms.Panel()
        Me.lblMainInstruction = New System.Windows.Forms.RichTextBox()
        Me.pnlActionControls = New System.Windows.Forms.FlowLayoutPanel()
        Me.picDialogIcon = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.pnlLeftBar.SuspendLayout()
        Me.pnlTopBar.SuspendLayout()
        CType(Me.picDialogIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlLeftBar
        '
        Me.pnlLeftBar.BackColor = System.Drawing.Color.Transparent
        Me.pnlLeftBar.Controls.Add(Me.picDialogIcon)
        Me.pnlLeftBar.Controls.Add(Me.PictureBox1)
        Me.pnlLeftBar.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeftBar.Location = New System.Drawing.Point(5, 0)
        Me.pnlLeftBar.Name = "pnlLeftBar"
        Me.pnlLeftBar.Size = New System.Drawing.Size(60, 96)
        Me.pnlLeftBar.TabIndex = 13
        '
        'pnlTopBar
        '
        Me.pnlTopBar.AutoSize = True
        Me.pnlTopBar.BackColor = System.Drawing.Color.Transparent
        Me.pnlTopBar.Controls.Add(Me.lblMainInstruction)
        Me.pnlTopBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTopBar.Location = New System.Drawing.Point(65, 0)
        Me.pnlTopBar.Name = "pnlTopBar"
        Me.pnlTopBar.Size = New System.Drawing.Size(312, 24)
        Me.pnlTopBar.TabIndex = 14
        '
        'lblMainInstruction
        '
        Me.lblMainInstruction.AutoSize = True
        Me.lblMainInstruction.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblMainInstruction.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMainInstruction.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(183, Byte), Integer))
        Me.lblMainInstruction.Location = New System.Drawing.Point(0, 0)
        Me.lblMainInstruction.Name = "lblMainInstruction"
        Me.lblMainInstruction.ReadOnly = True
        Me.lblMainInstruction.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.lblMainInstruction.Size = New System.Drawing.Size(97, 21)
        Me.lblMainInstruction.TabIndex = 3
        Me.lblMainInstruction.Text = "Main Instruction"
        '
        'pnlActionControls
        '
        Me.pnlActionControls.AutoSize = True
        Me.pnlActionControls.BackColor = System.Drawing.Color.Transparent
        Me.pnlActionControls.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlActionControls.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.pnlActionControls.Location = New System.Drawing.Point(65, 24)
        Me.pnlActionControls.Name = "pnlActionControls"
        Me.pnlActionControls.Size = New System.Drawing.Size(312, 72)
        Me.pnlActionControls.TabIndex = 15
        Me.pnlActionControls.WrapContents = False
        '
        'picDialogIcon
        '
        Me.picDialogIcon.BackColor = System.Drawing.Color.Transparent
        Me.picDialogIcon.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.picDialogIcon.Dock = System.Windows.Forms.DockStyle.Top
        Me.picDialogIcon.Location = New System.Drawing.Point(0, 5)
        Me.picDialogIcon.Name = "picDialogIcon"
        Me.picDialogIcon.Size = New System.Drawing.Size(60, 60)
        Me.picDialogIcon.TabIndex = 3
        Me.picDialogIcon.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(60, 5)
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBox2.Dock = System.Windows.Forms.DockStyle.Left
        Me.PictureBox2.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(5, 96)
        Me.PictureBox2.TabIndex = 12
        Me.PictureBox2.TabStop = False
        '
        'DialogBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(377, 96)
        Me.Controls.Add(Me.pnlActionControls)
        Me.Controls.Add(Me.pnlTopBar)
        Me.Controls.Add(Me.pnlLeftBar)
        Me.Controls.Add(Me.PictureBox2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogBox"
        Me.RememberPosition = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Dialogkasd"
        Me.pnlLeftBar.ResumeLayout(False)
        Me.pnlTopBar.ResumeLayout(False)
        Me.pnlTopBar.PerformLayout()
        CType(Me.picDialogIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents pnlLeftBar As Panel
    Friend WithEvents picDialogIcon As PictureBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents pnlTopBar As Panel
    Friend WithEvents lblMainInstruction As RichTextBox
    Friend WithEvents pnlActionControls As FlowLayoutPanel
End Class
End Namespace
