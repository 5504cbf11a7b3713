Imports Common
Imports Common.Data

Public Class ServerPassword
	Public Sub New()
	End Sub
	''' <summary>
	''' Passwort auf SipServer ändern
	''' </summary>
	''' <param name="oldpassword">Altes Passwort (Schlüssel auf Server wird benötigt)</param>
	''' <param name="newpassword">Neues Password welches gespeichert werden soll</param>
	''' <remarks></remarks>
	Public Sub Change(ByVal oldpassword As String, ByVal newpassword As String)
		Dim req As String = GetXml(oldpassword, newpassword)
		Dim xml As String = ""
		Dim cnt As Long = 0
		Dim ret As Boolean = False
		Try
			ret = SimpleInterface.ExecuteProcess(ServerObject.Type.InChangePw, req, xml, cnt, False, False)
		Catch ex As Exception
			' A thrown error is reported and passed on to the caller; otherwise the reply is
			' parsed and the checks below decide the outcome.
			Diagnostics.ErrorReporting.ReportError(ex)
			Throw
		End Try
		Dim manager As New XML.Manager
		manager.Source = xml
		manager.SetTable("result")
		manager.Next()
		' The server's reason is checked first, so it becomes the message even when the call
		' itself also failed.
		If manager.Value("pwchange") <> "TRUE" Then
			Throw New Exception(manager.Value("reason"))
		End If
		If Not ret Then
			Throw New Exception("Changing password failed")
		End If
	End Sub

	Private Function GetXml(oldpassword As String, newpassword As String) As String
		Dim xml As New XML.Manager
		xml.AddTable("info")
		xml.AddNew()
		xml.ValStr("oldpw") = oldpassword
		xml.ValStr("newpw") = newpassword
		Return xml.Source
	End Function

End Class
