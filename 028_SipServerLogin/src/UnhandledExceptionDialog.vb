' Shows an unhandled exception's details and, when closed with upload checked (the default),
' submits them as an error report. SetException formats the exception into the text box, which is
' what cmdClose sends.
Imports VelneZa

Public Class UnhandledExceptionDialog

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        cbUpload.Checked = True
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Try
            If cbUpload.Checked Then
                Dim submitter As New ErrorReport
                submitter.SubmitErrorReport(0, "", txtErrorInfo.Text)
            End If
            Me.Close()
        Catch ex As Exception
            ' If submission fails the dialog stays open, so the user can retry or uncheck upload.
            MsgBox("sending error report failed: " & ex.Message)
        End Try
    End Sub

    Public Sub SetException(ByVal ex As Exception)
        Try
            Dim sb As New Text.StringBuilder
            Common.Diagnostics.ErrorReporting.WriteException(sb, ex)
            Me.txtErrorInfo.Text = sb.ToString
        Catch ex2 As Exception
            MsgBox("creating error report failed: " & ex2.Message)
        End Try
    End Sub

End Class
