' Requests a document's translation from the server and packs the reply into a
' DocumentTranslation. GetTranslation builds the request with CreateReqXML, which reads the user
' given to the constructor. It sends the request, then reads status and error text from an info
' table, and the four trimmed text parts with their Mt flags from a FullText table.
Imports System.Text
Imports Common
Imports Common.Data
Imports VelneZa.User


Public Class ServerDocTranslation

	Private meUser As VelneZa.User.Model

	Public Sub New(ByVal usr As Model)
		meUser = usr
	End Sub

	Public Function GetTranslation(docId As Long, targetLng As String, reloadIfFailed As Boolean, getTitle As Boolean, getAbst As Boolean,
								   getClm As Boolean, getDsc As Boolean, doc As String) As DocumentTranslation

		Dim retTranslation As New DocumentTranslation

		Dim res As String
		Dim xml As String = CreateReqXML(docId, targetLng, reloadIfFailed, getTitle, getAbst, getClm, getDsc)

		res = SimpleInterface.GetServerResponse(ServerObject.Type.SBOTranslateFullText, xml)
		Dim m As New XML.Manager(res)
		If m.IsValid() Then
			' Only the first row of each table is read. An invalid reply skips both blocks and
			' still returns an object whose Status stays False.
			If m.SetTable("info") AndAlso m.Next() Then
				retTranslation.Status = m.ValBool("status")
				retTranslation.ErrMsg = m.ValStr("errMsg")
			End If
			If m.SetTable("FullText") AndAlso m.Next() Then
				retTranslation.Title = m.ValStr("title").Trim
				retTranslation.Abstract = m.ValStr("abst").Trim
				retTranslation.Claims = m.ValStr("clm").Trim
				retTranslation.Description = m.ValStr("dsc").Trim
				retTranslation.IsTitleMt = m.ValBool("titleIsMt")
				retTranslation.IsAbstractMt = m.ValBool("abstIsMt")
				retTranslation.IsClaimsMt = m.ValBool("clmIsMt")
				retTranslation.IsDescriptionMt = m.ValBool("dscIsMt")
			End If
		End If
		' Doc is set whatever the server answered, so the caller can match the result to its
		' document.
		retTranslation.Doc = doc
		m.Clear()
		Return retTranslation

	End Function

	Private Sub CorrectFT(ByRef ft As String)
		ft = XML.EntityConverter.Convert(ft, True)
		ft = XML.EntityConverter.RemoveXMLTags(ft)
	End Sub

	Private Function CreateReqXML(docId As Long, targetLng As String, reloadIfFailed As Boolean, getTitle As Boolean, getAbst As Boolean,
								  getClm As Boolean, getDsc As Boolean) As String
		Dim xml As New XML.Manager

		xml.AddTable("info")
		xml.AddNew()
		xml.ValNum("usrid") = meUser.Id
		xml.ValNum("docid") = docId
		xml.ValStr("lng") = targetLng
		xml.ValBool("reloadiffailed") = reloadIfFailed

		xml.ValBool("title") = getTitle
		xml.ValBool("abst") = getAbst
		xml.ValBool("clm") = getClm
		xml.ValBool("dsc") = getDsc

		' Both flags take the same user value.
		xml.ValBool("LightHouse") = meUser.PlusServiceActive
		xml.ValBool("OnDemand") = meUser.PlusServiceActive

		Return xml.Source
	End Function

End Class


''' <summary>
''' Result holder whose fields start empty or False, so any part the server did not send reads as
''' blank.
''' </summary>
Public Class DocumentTranslation
	Public Doc As String = ""
	Public ErrMsg As String = ""
	Public Status As Boolean = False
	Public Title As String = ""
	Public IsTitleMt As Boolean = False
	Public Abstract As String = ""
	Public IsAbstractMt As Boolean = False
	Public Claims As String = ""
	Public IsClaimsMt As Boolean = False
	Public Description As String = ""
	Public IsDescriptionMt As Boolean = False
End Class
