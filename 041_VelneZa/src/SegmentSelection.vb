Imports Common
Imports Common.Data

''' <summary>
''' Shared helpers that build the segment-tree requests, send them through SimpleInterface and turn
''' the replies into SegmentModel objects.
''' </summary>
Public Class SegmentSelection

	''' <summary>
	''' Löschen eines Segmentbaumeintrags
	''' </summary>
	''' <param name="sgtId"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function DeleteServerSegment(ByVal sgtId As Long, ByVal bDeassign As Boolean) As Boolean
		Dim result As Boolean
		Dim outval As String = CreateDelSegmentXML(sgtId, bDeassign)
		Dim inval As String = ""

		Dim cnt As Integer = 0
		' Returns only whether the call went through; the reply text is never read.
		result = SimpleInterface.ExecuteProcess(ServerObject.Type.InDelSgtTree, outval, inval, cnt, False, False)

		Return result
	End Function
	''' <summary>
	''' Übergeben des geänderten Titels, der Beschreibung, des Kommentars sowie des gewählten Filters und des aktuellen Suchprofils
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function SetSegmentDetails(ByVal sgtId As Long, ByVal userChanged As Boolean, ByVal titleCmtDscChanged As Boolean, ByVal filterChanged As Boolean, ByVal searchChanged As Boolean, ByVal famObs As Boolean, ByVal mailFlag As Boolean, ByVal title As String, ByVal cmt As String, ByVal dsc As String, ByVal filterId As Long, ByVal searchId As Long, ByVal objUsr As Long, ByVal isCriticalSearch As Boolean, ByRef errMsg As String) As Boolean
		Dim result As Boolean
		Dim xmlIn As String = ""
		Dim outval As String = CreateSegmentDetailsXML(sgtId, userChanged, titleCmtDscChanged, filterChanged, searchChanged, famObs, mailFlag, title, cmt, dsc, filterId, searchId, objUsr, isCriticalSearch)
		' Stays False unless the reply parses and has a "result" row whose first row says "ok",
		' after trimming and in any letter case.
		Dim retval As Boolean
		Dim cnt As Integer = 0

		result = SimpleInterface.ExecuteProcess(ServerObject.Type.InChangeSgt, outval, xmlIn, cnt, False, False)
		If result = True Then
			Dim xml As New XML.Manager(xmlIn)
			If xml.IsValid() Then
				If xml.SetTable("result") Then
					If xml.Next() Then
						If xml.ValStr("return").Trim().ToLower().Equals("ok") Then
							retval = True
						Else
							retval = False
						End If
					End If

				End If
			End If
		Else
			' The raw reply is handed back only when the call fails; on success errMsg keeps the
			' value passed in.
			errMsg = xmlIn
		End If
		Return retval
	End Function
	''' <summary>
	''' Verschieben eines Segmentbaumeintrags
	''' </summary>
	''' <param name="sgtId">ID des zu verschiebenden Segments</param>
	''' <param name="newParId">ID des neuen Elternknotens</param>
	''' <param name="oldParId">ID des alten Elternknotens</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function MoveSegment(ByVal sgtId As Long, ByVal newParId As Long, ByVal oldParId As Long, ByVal txt As String, ByVal dsc As String, ByVal cmt As String, ByVal bDeassign As Boolean) As Boolean
		' A move is flagged only when oldParId > 0; with zero or a negative old parent the request
		' is built like an add.
		Dim outval As String = CreateAddOrMoveSegmentXML(sgtId, newParId, oldParId, txt, dsc, cmt, False, bDeassign)
		Dim inval As String = ""
		Dim result As Boolean = False

		' Success needs a True return and cnt >= 0 after the call; starting at -1 makes an
		' untouched count read as failure.
		Dim cnt As Integer = -1
		If SimpleInterface.ExecuteProcess(ServerObject.Type.InAddSgtTree, outval, inval, cnt, False, False) Then
			result = cnt >= 0
		End If
		Return result
	End Function

	''' <summary>
	''' Hinzufügen eines Segmentbaumeinytng
	''' </summary>
	''' <param name="parId">ID des Elternknotens, an den der neue Knoten angehängt werdne soll</param>
	''' <param name="txt">Name des neuen Knotens</param>
	''' <param name="dsc">Beschreibung des neuen Segments</param>
	''' <returns>Das angelegte Segment bei Erfolg, sonst Nothing</returns>
	''' <remarks></remarks>
	Public Shared Function AddSegment(ByVal parId As Long, ByVal txt As String, ByVal dsc As String, ByVal cmt As String, ByRef outSgt As VelneZa.SegmentModel, ByVal isMemberBased As Boolean, pms As Long) As Boolean
		' oldParId -1 keeps movesgt False in the request.
		Dim outval As String = CreateAddOrMoveSegmentXML(1234, parId, -1, txt, dsc, cmt, isMemberBased, False)
		Dim xmlOut As String = ""

		Dim result As Boolean = False

		Dim cnt As Integer = 0
		If SimpleInterface.ExecuteProcess(ServerObject.Type.InAddSgtTree, outval, xmlOut, cnt, False, False) Then
			' Returns True whenever the call succeeds; if the reply has no "newsgt" row, outSgt is
			' a default SegmentModel, not Nothing. The comment is not copied into the model. On
			' failure outSgt is left as passed in.
			outSgt = SegmentSelection.CreateServerSgtFromXML(xmlOut, txt, dsc, isMemberBased, pms)
			result = True
		End If

		Return result
	End Function

	''' <summary>
	''' Kopieren eines Segment/Unter-Segmentes 
	''' </summary>
	''' <param name="sourceSgtId">ID des zu kopierenden Segments</param>
	''' <param name="targetSgtId">ID des gewünschten Ziel-Elternknotens</param>
	''' <returns>Neue ID des kopierten Segments oder aber: keine neue ID</returns>

	Public Shared Function CopySegment(ByVal sourceSgtId As Long, ByVal targetSgtId As Long, ByVal onlyStruct As Boolean, ByVal cnt As Long, ByVal nme As String, ByVal dsc As String, ByVal cmt As String, IsMemBased As Boolean, pms As Long) As SegmentModel
		Dim outval As String = CreateCopySegmentXML(sourceSgtId, targetSgtId, onlyStruct)
		Dim inval As String = ""
		Dim cpyNewSgt As SegmentModel = Nothing

		Dim res As Integer = 0
		' Nothing is returned when the call fails or the reply has no "cpysgt" row; the helper's
		' Boolean result is not used.
		If SimpleInterface.ExecuteProcess(ServerObject.Type.InCopySgt, outval, inval, res, False, False) Then
			CpySgtIdFromXML(inval, cnt, nme, dsc, cmt, IsMemBased, pms, cpyNewSgt)
		End If

		Return cpyNewSgt

	End Function

	''' <summary>
	''' Weiterverarbeiten der vom Server empfangenen Daten
	''' </summary>
	''' <param name="inXml">Die vom Server empfangene XML-Zeichenkette</param>
	''' <param name="cpyNewSgt"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Shared Function CpySgtIdFromXML(ByVal inXml As String, ByVal cnt As Long, ByVal nme As String, ByVal dsc As String, ByVal cmt As String, IsMemBased As Boolean, pms As Long, ByRef cpyNewSgt As SegmentModel) As Boolean
		Dim xml As New XML.Manager(inXml)
		Dim result As Boolean = False

		If xml.IsValid() Then
			If xml.SetTable("cpysgt") AndAlso xml.Next() Then
				' The id and parent come from the reply; the count, name, description and comment
				' come from the caller.
				cpyNewSgt = New SegmentModel(xml.ValNum("cpyid"), xml.ValNum("newparid"), pms, cnt, IsMemBased, False)
				cpyNewSgt.Name = nme
				cpyNewSgt.Description = dsc
				cpyNewSgt.Comment = cmt
				result = True
			End If
		End If
		Return result
	End Function

	''' <summary>
	''' Abrufen aller Informationen zur Erstellung des Segmentbaums
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function GetSegmentList() As Dictionary(Of Long, SegmentModel)
		Return GetSegmentList(0, False)
	End Function

	Public Shared Function GetSegmentList(sgtId As Long, ignorePms As Boolean) As Dictionary(Of Long, SegmentModel)

		Dim req As String = SegmentAssign.CreateXMLRequest(sgtId, False, ignorePms)
		Return CreateSegmentList(SimpleInterface.GetServerResponse(ServerObject.Type.InGetSgtTree, req))

	End Function

	''' <summary>
	''' Meldet Änderungen einer Segmentbasierten Überwachung an SipServer
	''' </summary>
	''' <param name="usrId">Id des Users (bzw. des familien-admin wen es um Familienmitglieder geht)</param>
	''' <param name="sgtId">Segment Id</param>
	''' <param name="isSendMailEnabled">Mailversand ein/aus</param>
	''' <param name="interval">Versandintervall (wird als zahl an den Server weitergegeben)</param>
	''' <remarks></remarks>
	Public Shared Sub SetSegmentNotify(usrId As Long, sgtId As Long, isSendMailEnabled As Boolean, interval As NotifyInterval)
		Dim req As String = CreateSetNotifyXML(usrId, sgtId, isSendMailEnabled, interval)
		Dim retVal As String = ""

		' Neither the return value nor the reply is checked, so a failed update goes unnoticed by
		' the caller.
		SimpleInterface.ExecuteProcess(ServerObject.Type.InSetNtfy, req, retVal, 0, False, False)
	End Sub

	''' <summary>
	''' Meldet den Notify sendstatus des Users 
	''' </summary>
	''' <param name="usrId">Id des users (bzw familien admin wen es um mitglieder geht)</param>
	''' <param name="outIsEnabled">Gibt an ob mail ver/ausschickt wird</param>
	''' <param name="outNotifyInt">Ver/Sendeperiode der mails</param>
	''' <remarks></remarks>
	Public Shared Function GetSegmentNotify(usrId As Long, sgtId As Long, ByRef outIsEnabled As Boolean, ByRef outNotifyInt As NotifyInterval, ByRef bNetworkPermission As Boolean) As Boolean
		Dim xmlIn As String = ""
		Dim req As String = CreateGetNotifyXML(sgtId)
		Dim result As Boolean
		Dim cnt As Integer = 0
		' Reading uses the same process type as SetSegmentNotify; only ntfyproc "get" in the
		' request differs.
		If SimpleInterface.ExecuteProcess(ServerObject.Type.InSetNtfy, req, xmlIn, cnt, False, False) Then
			' This plain-text reply is compared exactly, before any XML parsing.
			' bNetworkPermission is only ever written here, to False; otherwise it keeps the
			' caller's value.
			If xmlIn = "No network permission" Then
				bNetworkPermission = False
				outIsEnabled = False
				outNotifyInt = NotifyInterval.UserDefault
			Else
				outIsEnabled = XML.Manager.GetValueFromTabB(xmlIn, "result", "ntfy")
				outNotifyInt = CType(XML.Manager.GetValueFromTabN(xmlIn, "result", "prd"), NotifyInterval)
			End If
			' True only means the call went through, including the no-permission case.
			result = True
		Else
			result = False
		End If
		Return result
	End Function

#Region "Private helper functions"
	''' <summary>
	''' Erstellen des XML-requests
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Shared Function CreateSegmentDetailsXML(ByVal sgtId As Long, ByVal userChanged As Boolean, ByVal titleCmtDscChanged As Boolean, ByVal filterChanged As Boolean, ByVal searchChanged As Boolean, ByVal famObs As Boolean, ByVal mailFlag As Boolean, ByVal title As String, ByVal cmt As String, ByVal dsc As String, ByVal filterId As Long, ByVal searchId As Long, ByVal objUsr As Long, ByVal isCriticalSearch As Boolean) As String
		Dim xml As New XML.Manager

		xml.AddTable("info")
		xml.AddNew()
		xml.ValStr("pw") = ""
		xml.ValNum("sgtid") = sgtId
		xml.ValNum("procid") = 2 'kennzeichen für OHK Overview des SgtTrees !!

		xml.AddTable("sgt")
		xml.AddNew()
		' With famObs all three change flags are forced to 1, whatever the caller passed.
		If (famObs = True) Then
			xml.ValNum("usrchg") = 1
			xml.ValNum("dtlchg") = 1
			xml.ValNum("stdfltchg") = 1
		Else
			xml.ValNum("usrchg") = BoolToNum(userChanged)
			xml.ValNum("dtlchg") = BoolToNum(titleCmtDscChanged)
			xml.ValNum("stdfltchg") = BoolToNum(filterChanged)
		End If
		xml.ValNum("srchchg") = BoolToNum(searchChanged)
		xml.ValStr("title") = title
		xml.ValStr("cmt") = cmt
		xml.ValStr("dsc") = dsc
		xml.ValNum("sgtid") = sgtId
		xml.ValNum("srchid") = searchId
		xml.ValBool("isCriticalSearch") = isCriticalSearch
		xml.ValNum("stdfltid") = filterId

		xml.AddTable("sgtsel")
		xml.AddNew()
		' Only with famObs is the selection marked and the caller's mail flag and filter sent.
		' Otherwise chg is still 1, but issel 0, emailflag 0 and fltid -1 are fixed.
		If (famObs = True) Then
			xml.ValNum("chg") = 1
			xml.ValNum("issel") = 1
			xml.ValNum("usrid") = objUsr
			xml.ValNum("emailflag") = BoolToNum(mailFlag)
			xml.ValNum("fltid") = filterId
		Else
			xml.ValNum("chg") = 1
			xml.ValNum("issel") = 0
			xml.ValNum("usrid") = objUsr
			xml.ValNum("emailflag") = 0
			xml.ValNum("fltid") = -1
		End If
		Return xml.Source()
	End Function

	''' <summary>
	''' Erstellen des XML-requests
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Shared Function CreateDelSegmentXML(ByVal sgtId As Long, ByVal bDeassign As Boolean) As String
		Dim xml As New XML.Manager
		xml.AddTable("info")
		xml.AddNew()
		xml.ValNum("sgtid") = sgtId
		xml.ValBool("deassign") = bDeassign
		Return xml.Source()
	End Function
	''' <summary>
	''' Erstellen des XML-Requests
	''' </summary>
	''' <param name="sgtId"></param>
	''' <param name="newParId"></param>
	''' <param name="oldParId"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Shared Function CreateAddOrMoveSegmentXML(ByVal sgtId As Long, ByVal newParId As Long, ByVal oldParId As Long, ByVal txt As String, ByVal dsc As String, ByVal cmt As String, ByVal isMemberBased As Boolean, ByVal bDeassign As Boolean) As String
		Dim xml As New XML.Manager

		xml.AddTable("info")
		xml.AddNew()
		' Derived, not passed in. Example: oldParId 17 gives movesgt True; -1 gives False.
		xml.ValBool("movesgt") = oldParId > 0
		xml.ValNum("parid") = newParId
		xml.ValNum("oldparid") = oldParId
		xml.ValBool("deassign") = bDeassign
		xml.ValNum("delCnt") = -1

		xml.AddTable("newsgt")
		xml.AddNew()
		xml.ValNum("parid") = newParId
		xml.ValNum("id") = sgtId
		xml.ValStr("txt") = txt
		xml.ValStr("dsc") = dsc
		xml.ValStr("cmt") = cmt
		' Both timestamps come from the local clock when the request is built.
		xml.ValDate("lmodtme") = Date.Now
		xml.ValDate("crtme") = Date.Now
		xml.ValBool("isMemberBased") = isMemberBased

		Return xml.Source()
	End Function

	Private Shared Function CreateCopySegmentXML(ByVal sourceSgtId As Long, ByVal targetSgtId As Long, ByVal onlyStruct As Boolean) As String
		Dim xml As New XML.Manager
		xml.AddTable("par")
		xml.AddNew()
		xml.ValNum("sourceId") = sourceSgtId
		xml.ValNum("targetId") = targetSgtId
		xml.ValBool("onlyStruct") = onlyStruct
		Return xml.Source()

	End Function

	''' <summary>
	''' Erstellen des XML-Requests
	''' </summary>
	''' <param name="usrId"></param>
	''' <param name="sgtId"></param>
	''' <param name="isSendMailEnabled"></param>
	''' <param name="interval"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Shared Function CreateSetNotifyXML(ByVal usrId As Long, ByVal sgtId As Long, ByVal isSendMailEnabled As Boolean, ByVal interval As NotifyInterval) As String
		Dim xml As New XML.Manager

		xml.AddTable("info")
		xml.AddNew()
		xml.ValNum("usrid") = usrId
		xml.ValNum("sgtid") = sgtId
		xml.ValStr("ntfyproc") = "set"
		xml.ValBool("ntfy") = isSendMailEnabled
		' The enum is sent as its integer value.
		xml.ValNum("prd") = Convert.ToInt32(interval)

		Return xml.Source()
	End Function

	''' <summary>
	''' Erstellen des XML-Requests
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Shared Function CreateGetNotifyXML(sgtId As Long) As String
		Dim xml As New XML.Manager

		xml.AddTable("info")
		xml.AddNew()
		xml.ValNum("sgtid") = sgtId
		xml.ValStr("ntfyproc") = "get"

		Return xml.Source()
	End Function

	''' <summary>
	''' Weiterverarbeiten der vom Server empfangenen Daten
	''' </summary>
	''' <param name="inXml">Die vom Server empfangene XML-Zeichenkette</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Shared Function CreateServerSgtFromXML(ByVal inXml As String, ByVal txt As String, ByVal dsc As String, ByVal isMemberbased As Boolean, pms As Long) As SegmentModel
		Dim xml As New XML.Manager(inXml)
		' When the reply is invalid or lacks a "newsgt" row, a default SegmentModel is returned,
		' never Nothing.
		Dim t As New SegmentModel

		If xml.IsValid() Then
			If xml.SetTable("newsgt") AndAlso xml.Next() Then
				' The count is fixed at 0 and the comment is not set.
				t = New SegmentModel(xml.ValNum("newid"), xml.ValNum("newparid"), pms, 0, isMemberbased, False)
				t.Name = txt
				t.Description = dsc
			End If
		End If
		Return t
	End Function

	''' <summary>
	''' Verarbeiten der Informationen zur Erstellung des Segmentbaums
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Shared Function CreateSegmentList(ByVal inXML As String) As Dictionary(Of Long, SegmentModel)
		Dim xml As New XML.Manager(inXML)
		Dim outTree As New Dictionary(Of Long, SegmentModel)
		Dim isSuperAdmin As Boolean = False
		' Stays 0 if the "info" row is missing, which would then mark a node with id 0 as not
		' relevant.
		Dim notRelId As Long = 0

		Try
			If xml.IsValid() Then
				' The "info" row is optional; without it the user is not treated as super admin.
				If xml.SetTable("info") AndAlso xml.Next() Then
					isSuperAdmin = xml.ValBool("issuperadmin")
					notRelId = xml.ValNum("notRelId")
				End If

				'sgt table is important for all upcoming queries, but missSgt are 
				'in a seperate table, so loopcounter is used to step through both sql results
				For index As Int32 = 1 To 2

					Dim tableName As String

					If index = 1 Then
						tableName = "sgt"
					Else
						tableName = "missSgt"
					End If

					If xml.SetTable(tableName) Then
						While xml.Next()

							Dim pms As Long = xml.ValNum("pms")
							Dim nodeId As Long = xml.ValNum("id")
							Dim sgtType As SegmentType = CType(xml.ValNum("sgtType"), SegmentType)
							Dim isNotRelevant As Boolean = False
							Dim sgtCnt As Long = 0

							If (isSuperAdmin) Then
								' For a super admin every node gets permission value 1024 instead
								' of the one from the server.
								pms = 1024
							End If

							' memCnt wins when it is non-zero, otherwise famcnt is used. Example:
							' memCnt 0 and famcnt 5 give 5; memCnt 3 gives 3.
							If xml.ValNum("memCnt") = 0 Then
								sgtCnt = xml.ValNum("famcnt")
							Else
								sgtCnt = xml.ValNum("memCnt")
							End If

							If nodeId = notRelId Then
								isNotRelevant = True
							End If

							Dim tmpSgt As New SegmentModel(xml.ValNum("id"), xml.ValNum("parid"), pms, sgtType, sgtCnt, xml.ValBool("isMemberBased"), isNotRelevant, xml.ValNum("lmoduid"), xml.ValDate("lmodtme"))

							tmpSgt.Name = xml.ValStr("txt")
							tmpSgt.Description = xml.ValStr("dsc")
							tmpSgt.Comment = xml.ValStr("cmt")
							tmpSgt.SearchId = xml.ValNum("srchId")
							tmpSgt.FilterId = xml.ValNum("FilterId")
							tmpSgt.IsObservated = xml.ValBool("isObs")
							tmpSgt.ProjectID = xml.ValNum("prjId")
							' Only ever set to True here; a zero leaves the model's own default.
							If xml.ValNum("hasSegmentLink") <> 0 Then
								tmpSgt.HasSegmentLink = True
							End If

							' Only period 1 marks a critical search; any other value clears it.
							If xml.ValNum("period") = 1 Then
								tmpSgt.IsCriticalSearch = True
							Else
								tmpSgt.IsCriticalSearch = False
							End If

							' On a duplicate id the first entry wins, so a "sgt" row beats a
							' "missSgt" row with the same id.
							If Not outTree.ContainsKey(tmpSgt.Id) Then
								outTree.Add(tmpSgt.Id, tmpSgt)
							End If

						End While
					End If
				Next
			End If
		Catch ex As Exception
			' Any error drops the whole result: the caller gets an empty dictionary, not the nodes
			' read so far.
			Diagnostics.ErrorReporting.ReportError(ex)
			Return New Dictionary(Of Long, SegmentModel)
		End Try

		Return outTree
	End Function
	''' <summary>
	''' Konvertieren eines bool Wertes in Long für Kompatibilität
	''' </summary>
	''' <param name="inVal"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Shared Function BoolToNum(ByVal inVal As Boolean) As Long
		Return CLng(IIf(inVal = True, CLng(1), CLng(0)))
	End Function
#End Region

End Class
