''' <summary>
''' SearchManager builds XML requests for global search actions, sends them through SvrComm, and
''' reads search chains from the database to include in save and modify requests. Every request
''' starts with the single-row info table from AddInfo, which holds the user, the action code, the
''' name and the search index. Save and modify then append a srchtbl table with one row per search
''' in the chain and a srchRel table of parent/child links, and save also appends a usrPms table.
''' OpenSearch turns the server reply into IxsaLix search objects, and SetUsrPms sends caller-built
''' XML through VelneZa.SimpleInterface instead of SvrComm.
''' </summary>
Public Class SearchManager
	Private svr As New SvrComm
	Private db As New Common.Data.Database.Connector
	''' <summary>
	''' Prepended to every table name in the SQL built here: "srch_" on Oracle, so srchFld14 becomes
	''' srch_srchFld14, and empty on any other database.
	''' </summary>
	Private oraPfx As String
	
	Public Sub New(ByVal cSrchPath As String)
		db.Connect(cSrchPath)
		If db.DatabaseType = Common.Data.Database.SipConnection.ConnectionType.Oracle Then
			oraPfx = "srch_"
		Else
			oraPfx = ""
		End If
	End Sub

	Public Function OpenSearch(ByVal usrId As Long) As ArrayList
		Dim xmlMngr As New Common.Data.XML.Manager
		Dim res As String = ""
        Dim srchRes As IxsaLix.Types.Search.Object
		Dim searches As New ArrayList
		' An open request carries an empty name and search index 0.
		AddInfo(xmlMngr, usrId, "", 0, InGlobSearchGlob.GlobSearchAction.open)
		res = svr.GetSearch(xmlMngr.Source)
		xmlMngr.Source = res
		' An invalid reply, or one without a globSrch table, returns Nothing rather than an empty
		' list, so callers can tell a failed reply from a user with no searches.
		If Not xmlMngr.IsValid Then
			Return Nothing
		End If
        If xmlMngr.SetTable("globSrch") Then
            Do While Not xmlMngr.EOF
                srchRes = New IxsaLix.Types.Search.Object
                srchRes.id = xmlMngr.ValNum("idx")
                srchRes.name = xmlMngr.ValStr("nme")
                srchRes.Pms = xmlMngr.ValNum("pms")
                srchRes.crTme = xmlMngr.ValDate("crtme")
                srchRes.lModTme = xmlMngr.ValDate("lmod")
                srchRes.lModUsrName = xmlMngr.ValStr("lmodusrnme")
                srchRes.ownerName = xmlMngr.ValStr("usrnme")
                srchRes.srchXml = xmlMngr.Value("srch")
                srchRes.type = IxsaLix.Types.Search.Location.Srch
                ' Replies in the SIP 1.60 (attribute) format yield Version1 searches, and any other format is
                ' taken as Version2.
                If xmlMngr.XMLVersion = Common.Data.XML.Version.AttributeValue Then
                    srchRes.version = IxsaLix.Types.Search.Format.Version1
                Else
                    srchRes.version = IxsaLix.Types.Search.Format.Version2
                End If
                searches.Add(srchRes)
                xmlMngr.MoveNext()
            Loop
        Else
            Return Nothing
        End If
		Return searches
	End Function

	Public Function ModifySearch(ByVal usrId As Long, _
								  ByVal srchId As Long, _
								  ByVal newName As String) As String
		Dim xmlMngr As New Common.Data.XML.Manager
		Dim res As String = ""
		AddInfo(xmlMngr, usrId, newName, srchId, InGlobSearchGlob.GlobSearchAction.modify)
		xmlMngr.AddTable("srchtbl")
		xmlMngr.AddField("srch")
		AddSearch(xmlMngr, srchId)
		xmlMngr.AddTable("srchRel")
		xmlMngr.AddField("id")
		xmlMngr.AddField("srchId")
		' AddSrchRel returns False when srchId has no srchFld14 link with srchIdx above 0, and one
		' row with id = srchId and srchId = 0 then records that the search has no relation.
		If (Not AddSrchRel(xmlMngr, srchId)) Then
			xmlMngr.AddNew()
			xmlMngr.ValNum("id") = srchId
			xmlMngr.ValNum("srchId") = 0
		End If
		' The text left in res after UploadSearch is what the caller gets back.
		svr.UploadSearch(xmlMngr.Source, res)
		Return res
	End Function

	Public Sub RenameSearch(ByVal usrId As Long, _
							 ByVal srchId As Long, _
							 ByVal newName As String)
		Dim xmlMngr As New Common.Data.XML.Manager
		AddInfo(xmlMngr, usrId, newName, srchId, InGlobSearchGlob.GlobSearchAction.rename)
		svr.RenameSearch(xmlMngr.Source)
	End Sub

	Public Function DeleteSearch(ByVal usrId As Long, _
								  ByVal srchId As Long, _
								  ByRef resStr As String) As Boolean
		Dim xmlMngr As New Common.Data.XML.Manager
		AddInfo(xmlMngr, usrId, "", srchId, InGlobSearchGlob.GlobSearchAction.delete)
		Return svr.DeleteSearch(xmlMngr.Source, resStr)
	End Function

	Public Sub SetUsrPms(ByVal pmsXmlStr As String)
        Dim xml As New Common.Data.XML.Manager
		Dim res As String = ""

		' The caller's XML is reused as the request; only the action field of its info table is
		' overwritten with setpms.
		xml.Source = pmsXmlStr
		xml.SetTable("info")
		xml.ValNum("action") = Convert.ToInt32(InGlobSearchGlob.GlobSearchAction.setpms)
		' pmsXmlStr is ByVal, so this reassignment changes only the local copy that is sent, and
		' the result in res is not returned.
		pmsXmlStr = xml.Source
        VelneZa.SimpleInterface.ExecuteProcess( _
            VelneZa.ServerObject.Type.Sql, _
            pmsXmlStr, res)
    End Sub

	Public Function GetUserPms(ByVal srchId As Long, ByVal usrId As Long) As String
		Dim xmlMngr As New Common.Data.XML.Manager
		AddInfo(xmlMngr, usrId, "", srchId, InGlobSearchGlob.GlobSearchAction.getusrpms)
		Return svr.GetUsrPms(xmlMngr.Source)
	End Function

	Public Function SaveSearch(ByVal srchId As Long, _
								 ByVal newName As String, _
								 ByVal usrId As Long, _
								 ByVal usrPmsXml As String) As String
		Dim xmlMngr As New Common.Data.XML.Manager
		Dim res As String = ""
		AddInfo(xmlMngr, usrId, newName, srchId, InGlobSearchGlob.GlobSearchAction.save)
		xmlMngr.AddTable("srchtbl")
		xmlMngr.AddField("srch")
		AddSearch(xmlMngr, srchId)
		xmlMngr.AddTable("srchRel")
		xmlMngr.AddField("id")
		xmlMngr.AddField("srchId")
		If (Not AddSrchRel(xmlMngr, srchId)) Then
			xmlMngr.AddNew()
			xmlMngr.ValNum("id") = srchId
			xmlMngr.ValNum("srchId") = 0
		End If
        ' The usrPms table is appended last and only when usrPmsXml holds a valid usrLst table;
        ' otherwise the request is sent without it.
        AddUserPms(xmlMngr, usrPmsXml, srchId)
		svr.UploadSearch(xmlMngr.Source, res)
		Return res
	End Function
	''' <summary>
	''' Copies the usrid and pms of each usrLst row into a usrPms table and tags every row with idx
	''' = the search id; empty, invalid or usrLst-less input adds nothing, not even an empty table.
	''' </summary>
	Private Sub AddUserPms(ByRef iXm As Common.Data.XML.Manager, _
						   ByVal iXml As String, _
						   ByVal idx As Long)
		Dim xm As New Common.Data.XML.Manager(iXml)
        If iXml.Length = 0 Then
            Exit Sub
        End If
        If Not xm.IsValid Then
            Exit Sub
        End If
        If Not xm.SetTable("usrLst") Then
            Exit Sub
        End If
        iXm.AddTable("usrPms")
        iXm.AddField("usrid")
        iXm.AddField("pms")
		iXm.AddField("idx")
        While Not xm.EOF
            iXm.AddNew()
            iXm.ValStr("usrid") = xm.ValStr("usrid")
            iXm.ValStr("pms") = xm.ValStr("pms")
			iXm.ValNum("idx") = idx
            iXm.MoveNext()
            xm.MoveNext()
        End While

	End Sub
	''' <summary>
	''' Walks srchFld14 from srchId, adding one srchRel row per link whose srchIdx is above 0 and
	''' then recursing into that child, so links 5→8 and 8→12 give rows (5,8) and (8,12). The result
	''' reflects only this level, and for srchId 0 the function reaches its end and returns the
	''' Boolean default False.
	''' </summary>
	Private Function AddSrchRel(ByRef xm As Common.Data.XML.Manager, _
								  ByVal srchId As Long) As Boolean
		Dim rs As Common.Data.Database.RecordSet = Nothing
		Dim hasNewRel As Boolean = False
		If srchId <> 0 Then
			rs = db.GetRecordSet("select idx, srchIdx from " & oraPfx & _
									"srchFld14 where idx = " & srchId)
			If rs IsNot Nothing Then
				Do While rs.ReadNext
					' A row with srchIdx 0 or below ends the chain at this level.
					If rs.ValNum("srchIdx") > 0 Then
						xm.AddNew()
						xm.ValStr("id") = rs.ValStr("idx")
						xm.ValStr("srchId") = rs.ValStr("srchIdx")
						AddSrchRel(xm, rs.ValNum("srchIdx"))
						hasNewRel = True
					End If
				Loop
			End If
			Return hasNewRel
		End If
	End Function
	''' <summary>
	''' Adds one srch row for srchId, then recurses into every srchIdx that srchFld14 lists for it;
	''' the recursion stops at 0, so a chain 5→8→12→0 yields three rows.
	''' </summary>
	Private Sub AddSearch(ByRef xm As Common.Data.XML.Manager, _
							ByVal srchId As Long)
		Dim rs As Common.Data.Database.RecordSet = Nothing
		If srchId <> 0 Then
			xm.AddNew()
			Dim result As String = ""
			xm.ValStr("srch") = result
			rs = db.GetRecordSet("select srchIdx from " & oraPfx & _
				"SrchFld14 where idx = " & srchId)
			If rs IsNot Nothing Then
				Do While rs.ReadNext
					AddSearch(xm, rs.ValNum("srchIdx"))
				Loop
			End If
		End If
	End Sub
	Public Sub RmGlobSrch()
		' Removes only rows whose idx exceeds 999999, from each of the 23 tables below; rows with
		' lower indexes are left untouched.
		db.Execute("delete from " & oraPfx & "SrchFld0 where idx > 999999")
		db.Execute("delete from " & oraPfx & "SrchFld1 where idx > 999999")
		db.Execute("delete from " & oraPfx & "SrchFld2 where idx > 999999")
		db.Execute("delete from " & oraPfx & "SrchFld3 where idx > 999999")
		db.Execute("delete from " & oraPfx & "SrchFld3_1 where idx > 999999")
		db.Execute("delete from " & oraPfx & "SrchFld4 where idx > 999999")
		db.Execute("delete from " & oraPfx & "SrchFld4_1 where idx > 999999")
		db.Execute("delete from " & oraPfx & "SrchFld5 where idx > 999999")
		db.Execute("delete from " & oraPfx & "SrchFld5_1 where idx > 999999")
		db.Execute("delete from " & oraPfx & "SrchFld5_2 where idx > 999999")
		db.Execute("delete from " & oraPfx & "SrchFld6 where idx > 999999")
		db.Execute("delete from " & oraPfx & "SrchFld7 where idx > 999999")
		db.Execute("delete from " & oraPfx & "SrchFld7_1 where idx > 999999")
		db.Execute("delete from " & oraPfx & "SrchFld8 where idx > 999999")
		db.Execute("delete from " & oraPfx & "SrchFld9 where idx > 999999")
		db.Execute("delete from " & oraPfx & "SrchFld10 where idx > 999999")
		db.Execute("delete from " & oraPfx & "SrchFld10_1 where idx > 999999")
		db.Execute("delete from " & oraPfx & "SrchFld11 where idx > 999999")
		db.Execute("delete from " & oraPfx & "SrchFld12 where idx > 999999")
		db.Execute("delete from " & oraPfx & "SrchFld13 where idx > 999999")
		db.Execute("delete from " & oraPfx & "SrchFld14 where idx > 999999")
		db.Execute("delete from " & oraPfx & "SrchType where idx > 999999")
		db.Execute("delete from " & oraPfx & "Srchidx where idx > 999999")
	End Sub
	''' <summary>
	''' The action enum is stored as its numeric value, and tables that callers add afterwards
	''' follow this one in the same document.
	''' </summary>
	Private Sub AddInfo(ByRef xm As Common.Data.XML.Manager, _
						  ByVal usrId As Long, _
						  ByVal srchNme As String, _
						  ByVal srchIdx As Long, _
						  ByVal act As InGlobSearchGlob.GlobSearchAction)
		xm.AddTable("info")
		xm.AddField("usrId")
		xm.AddField("action")
		xm.AddField("srchNme")
		xm.AddField("srchIdx")
		xm.AddNew()
		xm.ValStr("srchNme") = srchNme
		xm.ValNum("srchIdx") = srchIdx
		xm.ValNum("action") = act
		xm.ValNum("usrId") = usrId
	End Sub

End Class
