''' <summary>
''' A dialog that collects the old password, a new password and its confirmation, checks them, and
''' asks VelneZa.ServerPassword to change the password. The caller sets oldPwd before showing the
''' form and reads newPwd after it hides. On load, the captions are localized and the old password
''' field is prefilled. OK validates the fields and then calls ChangePw. Both a successful OK and
''' Cancel only hide the form.
''' </summary>
Public Class FormChangePw

#Region "Public Members"
    Public usrNme As String
    Public oldPwd As String
    Public newPwd As String
#End Region

#Region "Private Methods"
    Private Sub FormChangePw_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Me.Text = LngSelect.My.Resources.strings.changePassword
        Me.btnCancel.Text = LngSelect.My.Resources.strings.cancel
        Me.btnOk.Text = LngSelect.My.Resources.strings.ok
        Me.lblOldPw.Text = LngSelect.My.Resources.strings.oldPassword & ":"
        Me.lblNewPw.Text = LngSelect.My.Resources.strings.newPassword & ":"
        Me.lblConfirmPw.Text = LngSelect.My.Resources.strings.confirmPassword & ":"

        txtOldPw.Text = oldPwd
        ' With no old password supplied, focus starts on the old password field; otherwise it
        ' skips ahead to the new one.
        If oldPwd = "" Then
            txtOldPw.Select()
        Else
            txtNewPw.Select()
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            ' Checks run in order and stop at the first failure, focusing the offending field;
            ' e.g. a five-character new password fails the length check even when the confirmation
            ' matches.
            If txtOldPw.Text = "" Then
                MsgBox(LngSelect.My.Resources.strings.insertOldPasswordFirst)
                txtOldPw.Focus()
            ElseIf txtNewPw.Text.Length < 6 Then
                MsgBox(LngSelect.My.Resources.strings.lessThanSixLettersAreNotAllowed)
                txtNewPw.Focus()
            ElseIf txtNewPw.Text <> txtPwConfirm.Text Then
                MsgBox(LngSelect.My.Resources.strings.confirmPasswordFieldNotEqualToNewPasswordField)
                txtPwConfirm.Focus()
            ElseIf (ChangePw() = True) Then
                MsgBox(LngSelect.My.Resources.strings.passwordChanged)
                newPwd = txtNewPw.Text
                btnOk.Focus()
                ' Hiding instead of closing keeps the form instance alive, so the caller can still
                ' read newPwd.
                Me.Hide()
            Else
                newPwd = ""
            End If
        Catch ex As Exception
            MsgBox(LngSelect.My.Resources.strings.passwordChangeFailed & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Hide()
    End Sub
#End Region

#Region "Functions"
    Private Function ChangePw() As Boolean
        Dim user As String = Me.usrNme
        Dim oldPw As String
        Dim newPw As String
        oldPw = txtOldPw.Text
        newPw = txtNewPw.Text
        Dim srvPw As New VelneZa.ServerPassword
        Try
            ' Any exception from Change is shown and turned into False, so success means the call
            ' returned normally.
            srvPw.Change(oldPw, newPw)
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try
        Return True

    End Function

#End Region

End Class
