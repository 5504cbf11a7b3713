''' <summary>
''' Modal prompt for re-entering credentials after a session expires: UserName and Password read and
''' write the label and password box directly, and the OK and Cancel buttons set the matching
''' DialogResult before closing, which ShowDialog returns to the caller.
''' </summary>
Public Class SessionExpiredDialog

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property UserName() As String
        Get
            Return lblUserName.Text
        End Get
        Set(ByVal value As String)
            lblUserName.Text = value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return txtPassword.Text
        End Get
        Set(ByVal value As String)
            txtPassword.Text = value
        End Set
    End Property


    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel

        Me.Close()
    End Sub

End Class
