Partial Class SBComment

    Private Sub InitializeComponent()
        pnlHead.SuspendLayout()
        CType(dropDownOperator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(dropDownBracket, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(btnClose, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(btnDrag, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(btnPlusMinus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(btnHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(chkWholeFam, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlHead
        '
        Me.pnlHead.Controls.SetChildIndex(Me.dropDownBracket, 0)
        Me.pnlHead.Controls.SetChildIndex(Me.btnClose, 0)
        Me.pnlHead.Controls.SetChildIndex(Me.btnDrag, 0)
        Me.pnlHead.Controls.SetChildIndex(Me.btnPlusMinus, 0)
        Me.pnlHead.Controls.SetChildIndex(Me.chkWholeFam, 0)
        Me.pnlHead.Controls.SetChildIndex(Me.btnHelp, 0)
        Me.pnlHead.Controls.SetChildIndex(Me.dropDownOperator, 0)
        Me.pnlHead.Controls.SetChildIndex(Me.txtTitle, 0)
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(-130, 0)
        '
        'chkWholeFam
        '
        Me.chkWholeFam.Location = New System.Drawing.Point(-110, 0)
        '
        'txtTitle
        '
        Me.txtTitle.Size = New System.Drawing.Size(0, 20)
        '
        'SBComment
        '
        Me.pnlHead.ResumeLayout(False)
        CType(Me.dropDownOperator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dropDownBracket, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnClose, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnDrag, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnPlusMinus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnHelp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkWholeFam, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
