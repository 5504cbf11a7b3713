<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormChangePw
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormChangePw))
        Me.lblOldPw = New RentaRia.LabelExt()
        Me.lblNewPw = New RentaRia.LabelExt()
        Me.lblConfirmPw = New RentaRia.LabelExt()
        Me.txtPwConfirm = New System.Windows.Forms.MaskedTextBox()
        Me.txtNewPw = New System.Windows.Forms.MaskedTextBox()
        Me.txtOldPw = New System.Windows.Forms.MaskedTextBox()
        Me.btnCancel = New RentaRia.ButtonExt()
        Me.btnOk = New RentaRia.ButtonExt()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblOldPw
        '
        Me.lblOldPw.AutoSize = True
        Me.lblOldPw.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblOldPw.Location = New System.Drawing.Point(3, 6)
        Me.lblOldPw.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
        Me.lblOldPw.Name = "lblOldPw"
        Me.lblOldPw.Size = New System.Drawing.Size(161, 20)
        Me.lblOldPw.TabIndex = 3
        Me.lblOldPw.Text = "Old Password"
        '
        'lblNewPw
        '
        Me.lblNewPw.AutoSize = True
        Me.lblNewPw.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblNewPw.Location = New System.Drawing.Point(3, 47)
        Me.lblNewPw.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
        Me.lblNewPw.Name = "lblNewPw"
        Me.lblNewPw.Size = New System.Drawing.Size(161, 20)
        Me.lblNewPw.TabIndex = 4
        Me.lblNewPw.Text = "New Password"
        '
        'lblConfirmPw
        '
        Me.lblConfirmPw.AutoSize = True
        Me.lblConfirmPw.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblConfirmPw.Location = New System.Drawing.Point(3, 88)
        Me.lblConfirmPw.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
        Me.lblConfirmPw.Name = "lblConfirmPw"
        Me.lblConfirmPw.Size = New System.Drawing.Size(161, 20)
        Me.lblConfirmPw.TabIndex = 5
        Me.lblConfirmPw.Text = "Confirm Pas..."
        '
        'txtPwConfirm
        '
        Me.txtPwConfirm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPwConfirm.Location = New System.Drawing.Point(170, 85)
        Me.txtPwConfirm.Name = "txtPwConfirm"
        Me.txtPwConfirm.Size = New System.Drawing.Size(185, 28)
        Me.txtPwConfirm.TabIndex = 3
        Me.txtPwConfirm.UseSystemPasswordChar = True
        '
        'txtNewPw
        '
        Me.txtNewPw.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtNewPw.Location = New System.Drawing.Point(170, 44)
        Me.txtNewPw.Name = "txtNewPw"
        Me.txtNewPw.Size = New System.Drawing.Size(185, 28)
        Me.txtNewPw.TabIndex = 2
        Me.txtNewPw.UseSystemPasswordChar = True
        '
        'txtOldPw
        '
        Me.txtOldPw.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtOldPw.Location = New System.Drawing.Point(170, 3)
        Me.txtOldPw.Name = "txtOldPw"
        Me.txtOldPw.Size = New System.Drawing.Size(185, 28)
        Me.txtOldPw.TabIndex = 1
        Me.txtOldPw.UseSystemPasswordChar = True
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(361, 85)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.ReadState = 0
        Me.btnCancel.Size = New System.Drawing.Size(114, 26)
        Me.btnCancel.TabIndex = 10
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.TooltipText = ""
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.SystemColors.Control
        Me.btnOk.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOk.Location = New System.Drawing.Point(361, 44)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.ReadState = 0
        Me.btnOk.Size = New System.Drawing.Size(114, 26)
        Me.btnOk.TabIndex = 9
        Me.btnOk.Text = "OK"
        Me.btnOk.TooltipText = ""
        Me.btnOk.UseVisualStyleBackColor = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.lblOldPw, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnCancel, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.txtPwConfirm, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.btnOk, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.txtNewPw, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.txtOldPw, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblNewPw, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblConfirmPw, 0, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 34.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(478, 125)
        Me.TableLayoutPanel1.TabIndex = 11
        '
        'FormChangePw
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(478, 125)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(600, 180)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(500, 180)
        Me.Name = "FormChangePw"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Change Password"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblOldPw As RentaRia.LabelExt
    Friend WithEvents lblNewPw As RentaRia.LabelExt
    Friend WithEvents lblConfirmPw As RentaRia.LabelExt
    Friend WithEvents btnOk As RentaRia.ButtonExt
    Friend WithEvents btnCancel As RentaRia.ButtonExt
    Friend WithEvents txtPwConfirm As System.Windows.Forms.MaskedTextBox
    Friend WithEvents txtNewPw As System.Windows.Forms.MaskedTextBox
    Friend WithEvents txtOldPw As System.Windows.Forms.MaskedTextBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
End Class
