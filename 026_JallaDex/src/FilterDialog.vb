' Each read of Filter builds a new Filter from the expression text box, leaving CaseSensitive
' False; OK sets DialogResult.OK and closes.
Partial Public Class FilterDialog

    Public ReadOnly Property Filter() As Filter
        Get
            Dim fltr As New Filter
            fltr.Expression = txtExpression.Text
            Return fltr
        End Get
    End Property

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub


End Class
