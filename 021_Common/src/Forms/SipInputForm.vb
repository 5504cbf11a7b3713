Namespace Forms
''' <summary>
''' Small modal window that edits one line of text: starts with the given text, OK returns
''' DialogResult.OK with the edited text in InputText.
''' </summary>
Public Class SipInputForm
    Inherits SipSimpleForm

    Private ReadOnly txtInput As New TextBox
    Private ReadOnly btnOk As New Button
    Private ReadOnly btnCancel As New Button

    Public Sub New(ByVal inText As String)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False
        ClientSize = New Size(360, 70)
        txtInput.SetBounds(10, 10, 340, 22)
        txtInput.Text = inText
        btnOk.SetBounds(194, 40, 75, 23)
        btnOk.Text = "OK"
        btnOk.DialogResult = DialogResult.OK
        btnCancel.SetBounds(275, 40, 75, 23)
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        Controls.AddRange(New Control() {txtInput, btnOk, btnCancel})
        AcceptButton = btnOk
        CancelButton = btnCancel
    End Sub

    Public Property InputText As String
        Get
            Return txtInput.Text
        End Get
        Set(ByVal value As String)
            txtInput.Text = value
        End Set
    End Property
End Class
End Namespace
