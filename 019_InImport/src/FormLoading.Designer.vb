<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormLoading
    Inherits System.Windows.Forms.Form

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
        Me.progBar = New Common.Controls.SipProgressBar()
        Me.lblHead = New System.Windows.Forms.Label()
        Me.lblPath = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'progBar
        '
        Me.progBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.progBar.GrayPercent = 0
        Me.progBar.GreenPercent = 0
        Me.progBar.Location = New System.Drawing.Point(12, 79)
        Me.progBar.Name = "progBar"
        Me.progBar.OneStepTimeMS = 0
        Me.progBar.RedPercent = 0
        Me.progBar.Size = New System.Drawing.Size(398, 21)
        Me.progBar.TabIndex = 42
        '
        'lblHead
        '
        Me.lblHead.AutoSize = True
        Me.lblHead.Location = New System.Drawing.Point(14, 20)
        Me.lblHead.Name = "lblHead"
        Me.lblHead.Size = New System.Drawing.Size(153, 13)
        Me.lblHead.TabIndex = 43
        Me.lblHead.Text = "loading evaluations from:"
        '
        'lblPath
        '
        Me.lblPath.AutoSize = True
        Me.lblPath.Location = New System.Drawing.Point(14, 46)
        Me.lblPath.Name = "lblPath"
        Me.lblPath.Size = New System.Drawing.Size(32, 13)
        Me.lblPath.TabIndex = 44
        Me.lblPath.Text = "path"
        '
        'FormLoading
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(422, 112)
        Me.Controls.Add(Me.lblPath)
        Me.Controls.Add(Me.lblHead)
        Me.Controls.Add(Me.progBar)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FormLoading"
        Me.ShowIcon = False
        Me.Text = "Import"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents progBar As Common.Controls.SipProgressBar
    Friend WithEvents lblHead As System.Windows.Forms.Label
    Friend WithEvents lblPath As System.Windows.Forms.Label
End Class
