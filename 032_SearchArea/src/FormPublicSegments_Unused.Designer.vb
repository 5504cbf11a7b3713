<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPublicSegments_Unused
    Inherits System.Windows.Forms.Form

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
        Me.btnCancel = New RentaRia.ButtonExt()
        Me.btnOk = New RentaRia.ButtonExt()
        Me.txtDsc = New System.Windows.Forms.RichTextBox()
        Me.sgtTree = New System.Windows.Forms.TreeView()
        Me.btnRef = New RentaRia.ButtonExt()
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnOk, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnRef, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.Image = Nothing
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(93, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.Color.Transparent
        Me.btnOk.Image = Nothing
        Me.btnOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOk.Location = New System.Drawing.Point(658, 37)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabIndex = 6
        Me.btnOk.Text = "OK"
        Me.btnOk.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        Me.btnRef.BackColor = System.Drawing.Color.Transparent
        Me.btnRef.Image = Nothing
        Me.btnRef.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRef.Name = "btnRef"
        Me.btnRef.TabIndex = 8
        Me.btnRef.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnOk, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnRef, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As RentaRia.ButtonExt
    Friend WithEvents btnOk As RentaRia.ButtonExt
    Friend WithEvents txtDsc As System.Windows.Forms.RichTextBox
    Friend WithEvents sgtTree As System.Windows.Forms.TreeView
    Friend WithEvents btnRef As RentaRia.ButtonExt
End Class
