<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPublicSegments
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
        Me.btnCancel = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.btnOk = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.txtDsc = New System.Windows.Forms.RichTextBox()
        Me.sgtTree = New System.Windows.Forms.TreeView()
        Me.btnRef = New LngSelect.LocalisedControls.SipSimpleButton()
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnOk, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnRef, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.AllowDrag = False
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnCancel.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnCancel.ButtonText = "24"
        Me.btnCancel.Checked = False
        Me.btnCancel.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnCancel.DrawEdge = True
        Me.btnCancel.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnCancel.FixedMStat = Common.Controls.Constants.MouseState.None
        Me.btnCancel.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnCancel.GlowEnabled = False
        Me.btnCancel.Image = Nothing
        Me.btnCancel.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.Center
        Me.btnCancel.Location = New System.Drawing.Point(658, 66)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.PaintBorder = True
        Me.btnCancel.ShowFocus = True
        Me.btnCancel.Size = New System.Drawing.Size(93, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.LngId = 24
        Me.btnCancel.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.btnCancel.ToolTip = ""
        Me.btnCancel.UseFixedBackColor = False
        '
        'btnOk
        '
        Me.btnOk.AllowDrag = False
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.BackColor = System.Drawing.Color.Transparent
        Me.btnOk.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnOk.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnOk.ButtonText = "OK"
        Me.btnOk.Checked = False
        Me.btnOk.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnOk.DrawEdge = True
        Me.btnOk.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnOk.FixedMStat = Common.Controls.Constants.MouseState.None
        Me.btnOk.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnOk.GlowEnabled = False
        Me.btnOk.Image = Nothing
        Me.btnOk.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.Center
        Me.btnOk.Location = New System.Drawing.Point(658, 37)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.PaintBorder = True
        Me.btnOk.ShowFocus = True
        Me.btnOk.Size = New System.Drawing.Size(93, 23)
        Me.btnOk.TabIndex = 6
        Me.btnOk.Text = "OK"
        Me.btnOk.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.btnOk.ToolTip = ""
        Me.btnOk.UseFixedBackColor = False
        '
        'txtDsc
        '
        Me.txtDsc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDsc.Location = New System.Drawing.Point(10, 525)
        Me.txtDsc.Name = "txtDsc"
        Me.txtDsc.ReadOnly = True
        Me.txtDsc.Size = New System.Drawing.Size(640, 57)
        Me.txtDsc.TabIndex = 5
        Me.txtDsc.Text = ""
        '
        'sgtTree
        '
        Me.sgtTree.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sgtTree.CheckBoxes = True
        Me.sgtTree.Location = New System.Drawing.Point(10, 37)
        Me.sgtTree.Name = "sgtTree"
        Me.sgtTree.Size = New System.Drawing.Size(640, 482)
        Me.sgtTree.TabIndex = 4
        '
        'btnRef
        '
        Me.btnRef.AllowDrag = False
        Me.btnRef.BackColor = System.Drawing.Color.Transparent
        Me.btnRef.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnRef.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.btnRef.ButtonText = "1457"
        Me.btnRef.Checked = False
        Me.btnRef.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.blue
        Me.btnRef.DrawEdge = True
        Me.btnRef.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnRef.FixedMStat = Common.Controls.Constants.MouseState.None
        Me.btnRef.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnRef.GlowEnabled = False
        Me.btnRef.Image = Nothing
        Me.btnRef.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.Center
        Me.btnRef.Location = New System.Drawing.Point(10, 8)
        Me.btnRef.Name = "btnRef"
        Me.btnRef.PaintBorder = True
        Me.btnRef.ShowFocus = True
        Me.btnRef.Size = New System.Drawing.Size(110, 23)
        Me.btnRef.TabIndex = 8
        Me.btnRef.LngId = 1457
        Me.btnRef.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.btnRef.ToolTip = ""
        Me.btnRef.UseFixedBackColor = False
        '
        'FormPublicSegments
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(761, 589)
        Me.Controls.Add(Me.btnRef)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.txtDsc)
        Me.Controls.Add(Me.sgtTree)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(777, 578)
        Me.Name = "FormPublicSegments"
        Me.RememberPosition = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnOk, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnRef, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents btnOk As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents txtDsc As System.Windows.Forms.RichTextBox
    Friend WithEvents sgtTree As System.Windows.Forms.TreeView
    Friend WithEvents btnRef As LngSelect.LocalisedControls.SipSimpleButton
End Class
