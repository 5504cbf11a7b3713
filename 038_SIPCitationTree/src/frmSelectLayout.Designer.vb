<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectLayout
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectLayout))
        Me.GroupBox1 = New LngSelect.LocalisedControls.GroupBox
        Me.optHori = New LngSelect.LocalisedControls.RadioButton
        Me.optVerti = New LngSelect.LocalisedControls.RadioButton
        Me.chkSetStnd = New LngSelect.LocalisedControls.CheckBox
        Me.btnOk = New LngSelect.LocalisedControls.Button
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optHori)
        Me.GroupBox1.Controls.Add(Me.optVerti)
        Me.GroupBox1.Controls.Add(Me.PictureBox2)
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(389, 199)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.LngId = 1913
        '
        'optHori
        '
        Me.optHori.AutoSize = True
        Me.optHori.Location = New System.Drawing.Point(6, 19)
        Me.optHori.Name = "optHori"
        Me.optHori.Size = New System.Drawing.Size(49, 17)
        Me.optHori.TabIndex = 1
        Me.optHori.TabStop = True
        Me.optHori.LngId = 1915
        Me.optHori.UseVisualStyleBackColor = True
        '
        'optVerti
        '
        Me.optVerti.AutoSize = True
        Me.optVerti.Location = New System.Drawing.Point(203, 19)
        Me.optVerti.Name = "optVerti"
        Me.optVerti.Size = New System.Drawing.Size(49, 17)
        Me.optVerti.TabIndex = 2
        Me.optVerti.TabStop = True
        Me.optVerti.LngId = 1916
        Me.optVerti.UseVisualStyleBackColor = True
        '
        'chkSetStnd
        '
        Me.chkSetStnd.AutoSize = True
        Me.chkSetStnd.Location = New System.Drawing.Point(18, 221)
        Me.chkSetStnd.Name = "chkSetStnd"
        Me.chkSetStnd.Size = New System.Drawing.Size(44, 17)
        Me.chkSetStnd.TabIndex = 1
        Me.chkSetStnd.LngId = 271
        Me.chkSetStnd.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(326, 217)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 2
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.SystemColors.Window
        Me.PictureBox2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox2.Image = My.Resources.Resources.verti2
        Me.PictureBox2.Location = New System.Drawing.Point(203, 42)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(178, 135)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 1
        Me.PictureBox2.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Image = My.Resources.Resources.hori2
        Me.PictureBox1.Location = New System.Drawing.Point(6, 42)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(178, 135)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'frmSelectLayout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(416, 250)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.chkSetStnd)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(432, 289)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(432, 289)
        Me.Name = "frmSelectLayout"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As LngSelect.LocalisedControls.GroupBox
    Friend WithEvents optHori As LngSelect.LocalisedControls.RadioButton
    Friend WithEvents optVerti As LngSelect.LocalisedControls.RadioButton
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents chkSetStnd As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents btnOk As LngSelect.LocalisedControls.Button

End Class
