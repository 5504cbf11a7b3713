' Asks the server for words matching a search term, with per-word counts and a total, for the user
' id given at construction. GetWordListFromSvr sends the request and CreateWordList parses the
' reply.
Imports Common.Data.XML

Public Class WordList
	Public Sub New(ByVal usrId As Long)
		_usrId = usrId
	End Sub
	Dim _usrId As Long
	Public Class WordListType
		Public Property Word As String
		Public Property Count As Long
	End Class
	Public Function GetWordListFromSvr(ByVal sSrchWord As String, ByRef totalCnt As Long) As List(Of WordList.WordListType)
		Dim resStr As String = ""
		Dim inXML As String = ""
		Dim xmlSource As New Manager

		If (xmlSource.AddTable("info")) Then
			xmlSource.AddNew()
			xmlSource.ValNum("usrid") = _usrId
		End If
		If (xmlSource.AddTable("WordListParams")) Then
			xmlSource.AddNew()

			' The word is lower-cased with the current culture, and a Nothing search word throws
			' here.
			xmlSource.Value("srchWord") = sSrchWord.ToLower
			xmlSource.ValBool("isNewVersion") = True
		End If
		inXML = xmlSource.Source

		If SimpleInterface.ExecuteProcess(ServerObject.Type.InavWordListCreate, inXML, resStr, 0, False, False) = True Then
			Return CreateWordList(resStr, totalCnt)
		Else
			' A failed call gives Nothing, whereas an invalid reply gives an empty list.
			Return Nothing
		End If


	End Function
	Private Function CreateWordList(ByVal resStr As String, ByRef totalCnt As Long) As List(Of WordList.WordListType)
		Dim list As New List(Of WordList.WordListType)
		Dim resMan As New Manager(resStr)
		If resMan.IsValid = True Then

			If resMan.SetTable("Total") = True Then
				While resMan.Next = True
					' totalCnt is written only when Total has rows, with the last row winning;
					' otherwise the caller's value stays.
					totalCnt = resMan.ValNum("Cnt")
				End While
			End If

			If resMan.SetTable("WordList") = True Then
				While resMan.Next = True
					Dim wl As New WordList.WordListType
					wl.Word = resMan.ValStr("Word")
					wl.Count = resMan.ValNum("Cnt")
					list.Add(wl)
				End While
			End If
		End If

		Return list
	End Function

End Class
