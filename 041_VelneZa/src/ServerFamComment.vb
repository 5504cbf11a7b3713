Imports Common
Imports Common.Data

Public Class ServerFamComment
	Public Sub New()
	End Sub
	''' <summary>
	''' Liste mit Anmerkungen abrufen (NICHT FUNKTIONAL)
	''' </summary>
	''' <param name="docLst"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetCommentList(ByVal docLst As Long()) As String
		Dim xmlin As String = GetCommentListXML(docLst)

		Return SimpleInterface.GetServerResponse(ServerObject.Type.InCmt, xmlin)

	End Function

	''' <summary>
	''' Abrufen des Mitglied-Kommentares
	''' </summary>
	''' <param name="memId">ID des Mitglieds</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function GetComment(ByVal memId As Long) As String
		Dim retXML As String = SimpleInterface.GetServerResponse(ServerObject.Type.InCmt, GetFamCommentXML(memId))

		Return ParseServerResponse(retXML)
	End Function

	''' <summary>
	''' Verarbeiten der vom Server zurückgegebenen Daten
	''' </summary>
	''' <param name="xml">Die Information im XML-Format vom Server</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function ParseServerResponse(ByVal xml As String) As String
		' Only the first "cmtlst" row is read. An invalid reply or no row gives an empty string,
		' so callers cannot tell a failure from an empty comment.
		Dim outXml As New XML.Manager(xml)

		If outXml.IsValid AndAlso outXml.SetTable("cmtlst") AndAlso outXml.Next() Then
			Return outXml.ValStr("cmt")
		Else
			Return ""
		End If
	End Function

	Public Shared Function ExecuteFamCmtSearch(ByVal xmlCond As String, ByVal usrId As Long, ByVal intern As Boolean) As String
		Return SimpleInterface.GetServerResponse(ServerObject.Type.InCmt, GetFamCmtSrchXml(xmlCond, usrId))
	End Function

	''' <summary>
	''' Erstellen des XML-Requests an den Server
	''' </summary>
	''' <param name="docLst">Dokumentenummern an denen Anmerkungen abgefragt werden sollen</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function GetCommentListXML(ByVal docLst As Long()) As String
		Dim xml As New XML.Manager
		xml.AddTable("info")
		xml.AddNew()
		xml.ValBool("isgetcmtlst") = True

		xml.AddTable("doclst")
		' One row per document id; an empty array still sends an empty "doclst" table.
		For Each doc As Long In docLst
			xml.AddNew()
			xml.ValNum("docid") = doc
		Next

		Return xml.Source
	End Function

	''' <summary>
	''' Erstellen des XML-Requests an den Server
	''' </summary>
	''' <param name="memId">ID des Mitglieds, dessen Kommentar abgefragt werden soll</param>
	''' <returns></returns>
	''' <remarks></remarks>

	Public Shared Function GetFamCommentXML(memId As Long) As String
		Dim xml As New XML.Manager
		xml.AddTable("info")
		xml.AddNew()
		xml.ValBool("getcmt") = True

		xml.AddTable("memlst")
		xml.AddNew()
		xml.ValNum("memid") = memId

		Return xml.Source
	End Function

	Private Shared Function GetFamCmtSrchXml(ByVal xmlCond As String, ByVal usrId As Long) As String
		Dim xml As New XML.Manager

		xml.AddTable("info")
		xml.AddNew()
		' The user id is sent as text here, unlike the numeric ids in the other requests.
		xml.ValStr("usrid") = CStr(usrId)
		xml.ValBool("issrch") = True

		' The condition XML is stored as a single string value inside the request.
		xml.ValStr("cond") = xmlCond

		Return xml.Source
	End Function


End Class
