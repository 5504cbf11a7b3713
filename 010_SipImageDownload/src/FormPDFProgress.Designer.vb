<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPDFProgress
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
        Me.prgDownload = New Common.Controls.SipProgressBar()
        Me.btnCancel = New Common.Controls.SipSimpleButton()
        Me.lblMessage = New System.Windows.Forms.Label()
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'prgDownload
        '
        Me.prgDownload.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.prgDownload.GrayPercent = 0
        Me.prgDownload.GreenPercent = 0
        Me.prgDownload.Location = New System.Drawing.Point(12, 38)
        Me.prgDownload.Name = "prgDownload"
        Me.prgDownload.OneStepTimeMS = 0
        Me.prgDownload.RedPercent = 0
        Me.prgDownload.Size = New System.Drawing.Size(381, 20)
        Me.prgDownload.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.AllowDrag = False
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnCancel.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnCancel.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnCancel.ButtonText = ""
        Me.btnCancel.Checked = False
        Me.btnCancel.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnCancel.DrawEdge = True
        Me.btnCancel.FixedBackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnCancel.FixedMStat = Common.Controls.Constants.MouseState.Normal
        Me.btnCancel.Font = New System.Drawing.Font("Verdana", 9.75!)
        Me.btnCancel.GlowEnabled = False
        Me.btnCancel.Image = Nothing
        Me.btnCancel.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.Right
        Me.btnCancel.Location = New System.Drawing.Point(283, 64)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.PaintBorder = True
        Me.btnCancel.ShowFocus = True
        Me.btnCancel.Size = New System.Drawing.Size(110, 20)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.btnCancel.ToolTip = ""
        Me.btnCancel.UseFixedBackColor = False
        '
        'lblMessage
        '
        Me.lblMessage.AutoSize = True
        Me.lblMessage.Font = New System.Drawing.Font("Verdana", 9.75!)
        Me.lblMessage.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(183, Byte), Integer))
        Me.lblMessage.Location = New System.Drawing.Point(12, 9)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(0, 16)
        Me.lblMessage.TabIndex = 5
        '
        'FormPDFProgress
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(405, 93)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.prgDownload)
        Me.DoNotUnloadOnClose = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormPDFProgress"
        Me.RememberPosition = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PDF Download"
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents prgDownload As Common.Controls.SipProgressBar
    Friend WithEvents btnCancel As Common.Controls.SipSimpleButton
    Friend WithEvents lblMessage As System.Windows.Forms.Label
End Class
