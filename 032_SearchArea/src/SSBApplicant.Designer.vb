Partial Public Class SSBApplicant

#Region " Component Designer generated code "

    Private WithEvents btnAssStd As Common.Controls.SipSimpleButton
    Private WithEvents optAssStd As System.Windows.Forms.RadioButton
    Private WithEvents optAssOrg As System.Windows.Forms.RadioButton
    Private appList As Common.Controls.SipExtendedView  'must be "extended view", because only "extended view" allows to add checkboxes for columns
    Private WithEvents txtAssOrg As Common.Controls.SipFlatTextBox
    Private lblCount As System.Windows.Forms.Label

#End Region

End Class
