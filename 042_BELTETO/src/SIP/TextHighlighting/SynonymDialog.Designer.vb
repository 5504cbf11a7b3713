Namespace SIP.TextHighlighting

    Partial Class SynonymDialog

        Friend WithEvents lblSyn As LngSelect.LocalisedControls.Label
        Friend WithEvents txtExpression As System.Windows.Forms.TextBox
        Friend WithEvents cbRegex As LngSelect.LocalisedControls.CheckBox
        Friend WithEvents lblPriority As LngSelect.LocalisedControls.Label
        Friend WithEvents NudPriority As System.Windows.Forms.NumericUpDown
        Friend WithEvents cbMarkWholeWord As LngSelect.LocalisedControls.CheckBox
        Friend WithEvents cmdOk As LngSelect.LocalisedControls.Button
        Friend WithEvents cbCaseSensitive As LngSelect.LocalisedControls.CheckBox
        Friend WithEvents cmdCancel As LngSelect.LocalisedControls.Button
        Private Sub InitializeComponent()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SynonymDialog))
            Me.lblSyn = New LngSelect.LocalisedControls.Label()
            Me.txtExpression = New System.Windows.Forms.TextBox()
            Me.cbRegex = New LngSelect.LocalisedControls.CheckBox()
            Me.lblPriority = New LngSelect.LocalisedControls.Label()
            Me.NudPriority = New System.Windows.Forms.NumericUpDown()
            Me.cbMarkWholeWord = New LngSelect.LocalisedControls.CheckBox()
            Me.cmdOk = New LngSelect.LocalisedControls.Button()
            Me.cmdCancel = New LngSelect.LocalisedControls.Button()
            Me.cbCaseSensitive = New LngSelect.LocalisedControls.CheckBox()
            CType(Me.NudPriority, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'lblSyn
            '
            Me.lblSyn.AutoSize = True
            Me.lblSyn.Font = New System.Drawing.Font("Verdana", 8.25!)
            Me.lblSyn.LngId = 2445
            Me.lblSyn.Location = New System.Drawing.Point(12, 20)
            Me.lblSyn.Name = "lblSyn"
            Me.lblSyn.Size = New System.Drawing.Size(61, 13)
            Me.lblSyn.TabIndex = 0
            Me.lblSyn.Text = "Synonym"
            '
            'txtExpression
            '
            Me.txtExpression.Font = New System.Drawing.Font("Verdana", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.txtExpression.Location = New System.Drawing.Point(15, 36)
            Me.txtExpression.Name = "txtExpression"
            Me.txtExpression.Size = New System.Drawing.Size(459, 40)
            Me.txtExpression.TabIndex = 1
            '
            'cbRegex
            '
            Me.cbRegex.AutoSize = True
            Me.cbRegex.Font = New System.Drawing.Font("Verdana", 8.25!)
            Me.cbRegex.LngId = 2449
            Me.cbRegex.Location = New System.Drawing.Point(15, 80)
            Me.cbRegex.Name = "cbRegex"
            Me.cbRegex.Size = New System.Drawing.Size(136, 17)
            Me.cbRegex.TabIndex = 2
            Me.cbRegex.Text = "Regular expression"
            Me.cbRegex.UseVisualStyleBackColor = True
            '
            'lblPriority
            '
            Me.lblPriority.AutoSize = True
            Me.lblPriority.Font = New System.Drawing.Font("Verdana", 8.25!)
            Me.lblPriority.LngId = 2450
            Me.lblPriority.Location = New System.Drawing.Point(12, 123)
            Me.lblPriority.Name = "lblPriority"
            Me.lblPriority.Size = New System.Drawing.Size(48, 13)
            Me.lblPriority.TabIndex = 3
            Me.lblPriority.Text = "Priority"
            '
            'NudPriority
            '
            Me.NudPriority.Location = New System.Drawing.Point(63, 121)
            Me.NudPriority.Maximum = New Decimal(New Integer() {2147483647, 0, 0, 0})
            Me.NudPriority.Minimum = New Decimal(New Integer() {-2147483648, 0, 0, -2147483648})
            Me.NudPriority.Name = "NudPriority"
            Me.NudPriority.Size = New System.Drawing.Size(120, 21)
            Me.NudPriority.TabIndex = 4
            '
            'cbMarkWholeWord
            '
            Me.cbMarkWholeWord.AutoSize = True
            Me.cbMarkWholeWord.Font = New System.Drawing.Font("Verdana", 8.25!)
            Me.cbMarkWholeWord.LngId = 2451
            Me.cbMarkWholeWord.Location = New System.Drawing.Point(15, 147)
            Me.cbMarkWholeWord.Name = "cbMarkWholeWord"
            Me.cbMarkWholeWord.Size = New System.Drawing.Size(123, 17)
            Me.cbMarkWholeWord.TabIndex = 5
            Me.cbMarkWholeWord.Text = "Mark whole word"
            Me.cbMarkWholeWord.UseVisualStyleBackColor = True
            '
            'cmdOk
            '
            Me.cmdOk.Font = New System.Drawing.Font("Verdana", 8.25!)
            Me.cmdOk.LngId = 122
            Me.cmdOk.Location = New System.Drawing.Point(226, 170)
            Me.cmdOk.Name = "cmdOk"
            Me.cmdOk.Size = New System.Drawing.Size(124, 35)
            Me.cmdOk.TabIndex = 6
            Me.cmdOk.Text = "OK"
            Me.cmdOk.UseVisualStyleBackColor = True
            '
            'cmdCancel
            '
            Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.cmdCancel.Font = New System.Drawing.Font("Verdana", 8.25!)
            Me.cmdCancel.LngId = 24
            Me.cmdCancel.Location = New System.Drawing.Point(356, 170)
            Me.cmdCancel.Name = "cmdCancel"
            Me.cmdCancel.Size = New System.Drawing.Size(118, 35)
            Me.cmdCancel.TabIndex = 7
            Me.cmdCancel.Text = "Cancel"
            Me.cmdCancel.UseVisualStyleBackColor = True
            '
            'cbCaseSensitive
            '
            Me.cbCaseSensitive.AutoSize = True
            Me.cbCaseSensitive.Font = New System.Drawing.Font("Verdana", 8.25!)
            Me.cbCaseSensitive.LngId = 2452
            Me.cbCaseSensitive.Location = New System.Drawing.Point(203, 80)
            Me.cbCaseSensitive.Name = "cbCaseSensitive"
            Me.cbCaseSensitive.Size = New System.Drawing.Size(109, 17)
            Me.cbCaseSensitive.TabIndex = 8
            Me.cbCaseSensitive.Text = "Case sensitive"
            Me.cbCaseSensitive.UseVisualStyleBackColor = True
            '
            'SynonymDialog
            '
            Me.AcceptButton = Me.cmdOk
            Me.CancelButton = Me.cmdCancel
            Me.ClientSize = New System.Drawing.Size(489, 217)
            Me.Controls.Add(Me.cbCaseSensitive)
            Me.Controls.Add(Me.cmdCancel)
            Me.Controls.Add(Me.cmdOk)
            Me.Controls.Add(Me.cbMarkWholeWord)
            Me.Controls.Add(Me.NudPriority)
            Me.Controls.Add(Me.lblPriority)
            Me.Controls.Add(Me.cbRegex)
            Me.Controls.Add(Me.txtExpression)
            Me.Controls.Add(Me.lblSyn)
            Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.MaximizeBox = False
            Me.MaximumSize = New System.Drawing.Size(505, 256)
            Me.MinimizeBox = False
            Me.MinimumSize = New System.Drawing.Size(505, 256)
            Me.Name = "SynonymDialog"
            CType(Me.NudPriority, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub

    End Class

End Namespace
