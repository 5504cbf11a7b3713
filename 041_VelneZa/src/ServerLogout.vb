' Sends a logout request with an empty body and throws when the server call reports failure.
Imports Common

Public Class ServerLogout
	Public Sub New()
	End Sub

	Public Shared Sub Logout()
		Dim req As String = ""
		Dim xml As String = ""
		Dim cnt As Long = 0
		Dim ret As Boolean = SimpleInterface.ExecuteProcess(ServerObject.Type.InLogout, req, xml, cnt, False, False)
		If Not ret Then
			Throw New Exception("Logout Failed.")
		End If
	End Sub

End Class
