' Fetches a document's comments, comment statuses, family comment and additional field values on a
' background thread, then hands them to listeners through three events. StartDownload starts a
' named worker thread, which asks the shared call handler for permission and then sends all four
' requests in one request manager round trip. The cancel flag is checked before sending, after the
' reply and before raising events, and a cancel seen at any of these checks suppresses all three
' events. Events are raised on the worker thread, family comment first.
Imports InavBasics.Threading

Public Class CommentHistoryDataDownload
	Public Event DocCmtReady(ByVal cmtStatList As Dictionary(Of Integer, VelneZa.Evaluation.Status.Model), _
													ByVal cmtList As VelneZa.DocCommentList)
	Public Event FamCmtReady(ByVal cmt As String)

	Public Event AddFldReady(ByVal fldVals As VelneZa.AdditionalFieldDataList)

	Private meFamCmt As VelneZa.ServerDocComment = Nothing

	Private meCallHandler As MultipleCallHandler = Nothing

	''' <summary>
	''' Set by Cancel on the caller's thread and only read by the worker; once true it stays true.
	''' </summary>
	Private meCancelled As Boolean = False

	Public Sub New(ByVal usrId As Long, _
								 ByVal inCallHandler As MultipleCallHandler)
		meCallHandler = inCallHandler
	End Sub

	Public Sub StartDownload(ByVal usrId As Long, _
													 ByVal docId As Long, _
													 ByVal memId As Long, _
													 ByVal famId As Long)
		DoDownload(usrId, docId, memId, famId)
	End Sub

	Private Sub DoDownload(ByVal usrId As Long, _
												 ByVal docId As Long, _
												 ByVal memId As Long, _
												 ByVal famId As Long)

		Dim downloadThread As New Threading.Thread(Sub() THREAD_DoDownload(usrId, docId, memId, famId))
		downloadThread.Name = "DoDownload"
		downloadThread.Start()
	End Sub

	Private Sub THREAD_DoDownload(ByVal usrId As Long, _
																ByVal docId As Long, _
																ByVal memId As Long, _
																ByVal famId As Long)
		Try
			' If the call handler refuses, the thread ends without raising any event.
			If meCallHandler.MayHandle(500) = False Then Exit Sub
			DownloadAll(usrId, docId, memId)
		Catch ex As Exception
			' A failure anywhere in the download shows its message box from the worker thread, and
			' no event is raised.
			MsgBox(ex.Message)
		End Try
	End Sub

	Private Sub DownloadAll(ByVal usrId As Long, _
													ByVal docId As Long, _
													ByVal memId As Long)

		' These start empty, so a failed GetResponse or a missing key still raises the events,
		' with an empty string or empty lists.
		Dim cmtStatList As New Dictionary(Of Integer, VelneZa.Evaluation.Status.Model)
		Dim cmtLst As New VelneZa.DocCommentList
		Dim famCmt As String = ""
		Dim inAddFld As New VelneZa.InAdditionalField
		Dim addFldsVals As New VelneZa.AdditionalFieldDataList

		Dim famCmtSrvrXml As String = VelneZa.ServerFamComment.GetFamCommentXML(memId)
		Dim cmtsSrvrXml As String = VelneZa.ServerDocComment.GetCommentListXML(docId, memId)
		Dim cmtStatListSrvrXml As String = VelneZa.ServerDocComment.GetCmtStatListXML
		Dim strAddFldsValsSrvrXml As String = VelneZa.InAdditionalField.CreateGetFieldDataXML({docId}, False)

		Dim response As Dictionary(Of Integer, VelneZa.RequestManager.ServerResponse) = Nothing

		Dim requestManager As New VelneZa.RequestManager.RequestManager_Itf

		requestManager.Init()
		' The integer keys 1 to 4 pair each request with its reply entry below, so a key changed
		' here must also change in its ContainsKey check.
		requestManager.AddRequest(VelneZa.ServerCalls.GetDocCmts, cmtsSrvrXml, 1)
		requestManager.AddRequest(VelneZa.ServerCalls.GetDocCmts, cmtStatListSrvrXml, 2)
		requestManager.AddRequest(VelneZa.ServerCalls.GetFamAnnotation, famCmtSrvrXml, 3)
		requestManager.AddRequest(VelneZa.ServerCalls.GetFieldValues, strAddFldsValsSrvrXml, 4)


		If meCancelled Then Exit Sub
		If requestManager.GetResponse(response) Then
			If meCancelled Then Exit Sub
			If response.ContainsKey(1) Then
				cmtLst = VelneZa.ServerDocComment.CreateCommentListFromXML(New Common.Data.XML.Manager(response(1).xml))
			End If
			If response.ContainsKey(2) Then
				Dim cmtStatListSrvrRes As String = response(2).xml
				' The dictionary comes from VelneZa.Evaluation.Manager.GetStatusDict; the key 2
				' reply text is not passed to it.
				cmtStatList = VelneZa.Evaluation.Manager.GetStatusDict
			End If
			If response.ContainsKey(3) Then
				famCmt = VelneZa.ServerFamComment.ParseServerResponse(response(3).xml)
			End If
			If response.ContainsKey(4) Then
				addFldsVals = VelneZa.InAdditionalField.CreateFiledDataList(response(4).xml)
			End If
		End If

		If meCancelled Then Exit Sub
		RaiseEvent FamCmtReady(famCmt)
		RaiseEvent DocCmtReady(cmtStatList, cmtLst)
		RaiseEvent AddFldReady(addFldsVals)

	End Sub

	''' <summary>
	''' Gets the same data with one server call per item instead of a batch, then raises the same
	''' events in the same order after one cancel check.
	''' </summary>
	Private Sub DownloadSeparate(ByVal usrId As Long, _
																	 ByVal docId As Long, _
																	 ByVal memId As Long)
		Dim famCmt As String
		Dim cmtStatList As Dictionary(Of Integer, VelneZa.Evaluation.Status.Model) = VelneZa.Evaluation.Manager.GetStatusDict
		Dim cmtLst As VelneZa.DocCommentList = VelneZa.ServerDocComment.GetCommentList(docId, memId)
		famCmt = VelneZa.ServerFamComment.GetComment(memId)
		Dim inAddFld As New VelneZa.AdditionalFieldList
		Dim addFldVal As VelneZa.AdditionalFieldDataList = VelneZa.InAdditionalField.GetFieldData({docId}, False, inAddFld)

		If meCancelled Then Exit Sub
		RaiseEvent FamCmtReady(famCmt)
		RaiseEvent DocCmtReady(cmtStatList, cmtLst)
		RaiseEvent AddFldReady(addFldVal)

	End Sub

	''' <summary>
	''' Stops nothing already in flight; the worker notices the flag only at its next check.
	''' </summary>
	Public Sub Cancel()
		meCancelled = True
	End Sub

End Class
