' Passes a numbered process request and its XML input to a shared server object, which must be set
' through SetInternServerObject before any call; any failure is reported through ErrorReporting
' and then rethrown to the caller.
Imports Common.Data.XML
Imports Common.Diagnostics
Imports VelneZa.MessageCompClient

Public Class UserDataInterface
    Private Shared g_userDataServer As IMessageComp

    Public Shared Sub SetInternServerObject(userDataServer As IMessageComp)
        g_userDataServer = userDataServer
    End Sub

    Public Shared Function GetServerResponseIntern(procNo As Integer, inXML As String) As MessageCompResponse
        Try
            Return g_userDataServer.ExecuteProcess(procNo, inXML)
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex, "Error while contacting user data server")
            Throw ex
        End Try
    End Function
End Class
