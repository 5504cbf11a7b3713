<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetToTopForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SetToTopForm))
        Me.lstCC = New System.Windows.Forms.ListBox()
        Me.lstType = New System.Windows.Forms.ListBox()
        Me.lstTop = New System.Windows.Forms.ListBox()
        Me.btnDel = New System.Windows.Forms.Button()
        Me.btnMoveDown = New System.Windows.Forms.Button()
        Me.btnMoveUp = New System.Windows.Forms.Button()
        Me.btnMoveRight = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New LngSelect.LocalisedControls.Button()
        Me.chkSelectAll = New LngSelect.LocalisedControls.CheckBox()
        Me.SuspendLayout()
        '
        'lstCC
        '
        Me.lstCC.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lstCC.FormattingEnabled = True
        Me.lstCC.ItemHeight = 14
        Me.lstCC.Location = New System.Drawing.Point(16, 13)
        Me.lstCC.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.lstCC.Name = "lstCC"
        Me.lstCC.Size = New System.Drawing.Size(159, 452)
        Me.lstCC.TabIndex = 0
        '
        'lstType
        '
        Me.lstType.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lstType.FormattingEnabled = True
        Me.lstType.ItemHeight = 14
        Me.lstType.Location = New System.Drawing.Point(184, 13)
        Me.lstType.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.lstType.Name = "lstType"
        Me.lstType.Size = New System.Drawing.Size(264, 452)
        Me.lstType.TabIndex = 1
        '
        'lstTop
        '
        Me.lstTop.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lstTop.FormattingEnabled = True
        Me.lstTop.ItemHeight = 14
        Me.lstTop.Location = New System.Drawing.Point(517, 13)
        Me.lstTop.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.lstTop.Name = "lstTop"
        Me.lstTop.Size = New System.Drawing.Size(269, 452)
        Me.lstTop.TabIndex = 3
        '
        'btnDel
        '
        Me.btnDel.Image = My.Resources.Resources.Arrow_Left
        Me.btnDel.Location = New System.Drawing.Point(457, 59)
        Me.btnDel.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btnDel.Name = "btnDel"
        Me.btnDel.Size = New System.Drawing.Size(52, 40)
        Me.btnDel.TabIndex = 6
        Me.btnDel.UseVisualStyleBackColor = True
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Image = My.Resources.Resources.Arrow_Down
        Me.btnMoveDown.Location = New System.Drawing.Point(796, 59)
        Me.btnMoveDown.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(52, 40)
        Me.btnMoveDown.TabIndex = 5
        Me.btnMoveDown.UseVisualStyleBackColor = True
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Image = My.Resources.Resources.Arrow_Up
        Me.btnMoveUp.Location = New System.Drawing.Point(796, 13)
        Me.btnMoveUp.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(52, 40)
        Me.btnMoveUp.TabIndex = 4
        Me.btnMoveUp.UseVisualStyleBackColor = True
        '
        'btnMoveRight
        '
        Me.btnMoveRight.Image = My.Resources.Resources.Arrow_Right
        Me.btnMoveRight.Location = New System.Drawing.Point(457, 13)
        Me.btnMoveRight.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btnMoveRight.Name = "btnMoveRight"
        Me.btnMoveRight.Size = New System.Drawing.Size(52, 40)
        Me.btnMoveRight.TabIndex = 2
        Me.btnMoveRight.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnOk.Location = New System.Drawing.Point(796, 418)
        Me.btnOk.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(125, 23)
        Me.btnOk.TabIndex = 7
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnCancel.LngId = CType(24, Long)
        Me.btnCancel.Location = New System.Drawing.Point(796, 447)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(125, 23)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Der Vorgang ist aufgrund des aktuellen Zustands des Objekts ungültig."
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'chkSelectAll
        '
        Me.chkSelectAll.AutoSize = True
        Me.chkSelectAll.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkSelectAll.LngId = CType(255, Long)
        Me.chkSelectAll.Location = New System.Drawing.Point(796, 106)
        Me.chkSelectAll.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(431, 17)
        Me.chkSelectAll.TabIndex = 9
        Me.chkSelectAll.Text = "Der Vorgang ist aufgrund des aktuellen Zustands des Objekts ungültig."
        Me.chkSelectAll.UseVisualStyleBackColor = True
        '
        'SetToTopForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(937, 482)
        Me.Controls.Add(Me.chkSelectAll)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnDel)
        Me.Controls.Add(Me.btnMoveDown)
        Me.Controls.Add(Me.btnMoveUp)
        Me.Controls.Add(Me.lstTop)
        Me.Controls.Add(Me.btnMoveRight)
        Me.Controls.Add(Me.lstType)
        Me.Controls.Add(Me.lstCC)
        Me.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Name = "SetToTopForm"
        Me.Text = "Set to top"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstCC As System.Windows.Forms.ListBox
    Friend WithEvents lstType As System.Windows.Forms.ListBox
    Friend WithEvents btnMoveRight As System.Windows.Forms.Button
    Friend WithEvents lstTop As System.Windows.Forms.ListBox
    Friend WithEvents btnMoveUp As System.Windows.Forms.Button
    Friend WithEvents btnMoveDown As System.Windows.Forms.Button
    Friend WithEvents btnDel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As LngSelect.LocalisedControls.Button
    Friend WithEvents chkSelectAll As LngSelect.LocalisedControls.CheckBox
End Class
