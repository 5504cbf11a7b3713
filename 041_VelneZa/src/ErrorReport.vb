''' <summary>
''' Sends a free-text error report to the server as one ErrorReport process, with the user id and
''' name on the first line, and throws when the value returned through recd is not zero.
''' </summary>
Public Class ErrorReport
    Public Sub New()
    End Sub
    Public Sub SubmitErrorReport(ByVal userid As Int64, ByVal username As String, ByVal text As String)
        Dim send As String = ""
        Dim recd As Int64 = 0
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine(userid.ToString & " " & username)
        sb.Append(text)
        SimpleInterface.ExecuteProcess(ServerObject.Type.ErrorReport, sb.ToString, send, recd, False, False)
        If recd <> 0 Then
            Throw New Exception("Sending error report failed")
        End If
    End Sub
End Class
