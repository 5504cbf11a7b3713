' Logs a user in and keeps the result in shared state. Init sends the login XML, parses the reply
' and replaces ActiveUser with a Model filled from it, while Login turns Init's exceptions into an
' error string. ActiveUser is Nothing until Init gets a valid reply, so IsProcessServiceActive
' must only run after a login.
Namespace User
Public Class Login
	Public Shared Property StartMode As InavStartType

	Public Shared ReadOnly Property ActiveUser As User.Model
	Public Shared Function Init(ByVal userName As String, ByVal password As String, ByRef outXml As String, ByRef xmlManager As Common.Data.XML.Manager) As Boolean
		outXml = SimpleInterface.GetServerResponse(ServerObject.Type.SBOPortableLogin, XML.Creator.Login(userName, password))
		xmlManager = New Common.Data.XML.Manager(outXml)

		If xmlManager.IsValid Then
			' ActiveUser is replaced before the id check, so a refused login still leaves this
			' model active.
			_activeUser = New VelneZa.User.Model()
			_activeUser.Name = userName
			_activeUser.Init(xmlManager)
			' Id stays -1 when the reply has no result row, so this returns False.
			Return (ActiveUser.Id > 0)
		Else
			Throw New System.Exception(outXml)
		End If
	End Function

	''' <summary>
	''' Logs in as Init does. A refusal or a failed call returns False with the server's or the
	''' connection's message in errorCode.
	''' </summary>
	Public Shared Function Login(ByVal userName As String, ByVal password As String, <Runtime.InteropServices.Out()> ByRef errorCode As String, <Runtime.InteropServices.Out()> ByRef xmlManager As Common.Data.XML.Manager) As Boolean
		Dim outXml As String = ""
		errorCode = ""
		xmlManager = Nothing
		Try
			If Init(userName, password, outXml, xmlManager) Then Return True
			errorCode = outXml
		Catch ex As Exception
			errorCode = ex.Message
		End Try
		Return False
	End Function

	Public Shared Function IsProcessServiceActive() As Boolean
		Dim res As Boolean = False

		' Other licences give False whatever the user's flag says.
		If ActiveUser.License.IsPremium = True Or ActiveUser.License.IsProfessional = True Then
			res = ActiveUser.IsProcessServiceActive
		Else
			res = False
		End If

		Return res
	End Function
End Class
End Namespace
