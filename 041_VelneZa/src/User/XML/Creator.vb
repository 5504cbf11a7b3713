' Builds the login request XML: one info row with the credentials, client version, program
' identity, OS UI language and flags asking for extra info and projects.
Imports Common.Data.XML
Imports System.Globalization

Namespace User.XML
Public Class Creator
	Public Shared Function Login(ByVal userName As String, ByVal password As String) As String
		Dim x As New Manager()

		x.AddTable("info")
		x.AddNew()
		x.ValStr("usrnme") = userName
		x.ValStr("pw") = password
		' Only dots are removed, so any other non-digit makes Long.Parse throw.
		x.ValNum("inavvsn") = Long.Parse(ClientVersion.Version.Replace(".", ""))
		x.ValNum("progType") = 1
		x.ValStr("progTypeName") = "INavPortable"
		x.ValBool("getaddinfo") = True
		x.ValStr("osLanguage") = System.Globalization.CultureInfo.InstalledUICulture.TwoLetterISOLanguageName
		x.ValBool("loadprojects") = True

		Return x.Source
	End Function
End Class
End Namespace
