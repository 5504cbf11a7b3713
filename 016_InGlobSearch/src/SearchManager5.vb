''' <summary>
''' SearchManager5 builds XML requests for global search actions, sends them through SvrComm, and
''' reads search chains from srchFld14 to include in save and modify requests. Every request begins
''' with the single-row info table from AddInfo, carrying the user, a code from the local
''' GlobSearchAction enum, the name and the search index. Save and modify then append a SearchList
''' table with one row per search in the chain and a srchRel table of parent/child links, and pass
''' the document to UploadSearch. OpenSearch returns the server reply as unparsed text. All SQL here
''' uses the table names without any prefix, whatever the database type.
''' </summary>
Public Class SearchManager5
  Private svr As New SvrComm
  Private db As New Common.Data.Database.Connector

  ''' <summary>
  ''' These numbers are what is written into the action field of the info table.
  ''' </summary>
  Public Enum GlobSearchAction
    save = 1
    open = 2
    rename = 3
    modify = 4
    delete = 5
    setpms = 6
    getusrpms = 7
  End Enum

  ''' <summary>
  ''' The constructor only connects, and every query below runs on this connection.
  ''' </summary>
  Public Sub New(ByVal cSrchPath As String)
    db.Connect(cSrchPath)
  End Sub

  ''' <summary>
  ''' The reply is returned exactly as received, with no validity check.
  ''' </summary>
  Public Function OpenSearch(ByVal usrId As Long) As String
    Dim xmlMngr As New Common.Data.XML.Manager
    Dim res As String = ""
    AddInfo(xmlMngr, usrId, "", 0, GlobSearchAction.open)
    res = svr.GetSearch(xmlMngr.Source)
    Return res
  End Function

	Public Function ModifySearch(ByVal usrId As Long, ByVal srchId As Long, ByVal newName As String) As String
		Dim xmlMngr As New Common.Data.XML.Manager
		Dim res As String = ""
		' MsgBox is modal, so the modify request is not built until the box is dismissed.
		MsgBox("Modify Search, search id: " & srchId)
		AddInfo(xmlMngr, usrId, newName, srchId, GlobSearchAction.modify)
		xmlMngr.AddTable("SearchList")
		xmlMngr.AddField("srch")
		AddSearch(xmlMngr, srchId)
		xmlMngr.AddTable("srchRel")
		xmlMngr.AddField("id")
		xmlMngr.AddField("srchId")
		' When no link above 0 exists, a single row with srchId 0 marks the search as having no
		' relation.
		If (Not AddSrchRel(xmlMngr, srchId)) Then
			xmlMngr.AddNew()
			xmlMngr.ValNum("id") = srchId
			xmlMngr.ValNum("srchId") = 0
		End If
		svr.UploadSearch(xmlMngr.Source, res)
		Return res
	End Function

	Public Sub RenameSearch(ByVal usrId As Long, _
							 ByVal srchId As Long, _
							 ByVal newName As String)
		Dim xmlMngr As New Common.Data.XML.Manager
		AddInfo(xmlMngr, usrId, newName, srchId, GlobSearchAction.rename)
		svr.RenameSearch(xmlMngr.Source)
	End Sub

	Public Function DeleteSearch(ByVal usrId As Long, _
								  ByVal srchId As Long, _
								  ByRef resStr As String) As Boolean
		Dim xmlMngr As New Common.Data.XML.Manager
		AddInfo(xmlMngr, usrId, "", srchId, GlobSearchAction.delete)
		Return svr.DeleteSearch(xmlMngr.Source, resStr)
	End Function

	Public Sub SetUsrPms(ByVal pmsXmlStr As String)
        Dim xml As New Common.Data.XML.Manager
		Dim res As String = ""
		xml.Source = pmsXmlStr
        ' The action is overwritten only when the caller's XML has an info table; otherwise the
        ' XML is sent unchanged.
        If xml.SetTable("info") Then
            xml.ValNum("action") = GlobSearchAction.setpms
        End If
		pmsXmlStr = xml.Source
        ' The result in res is not returned, so the caller gets no feedback beyond exceptions.
        VelneZa.SimpleInterface.ExecuteProcess( _
            VelneZa.ServerObject.Type.Sql, _
            pmsXmlStr, res)
    End Sub

	Public Function GetUserPms(ByVal srchId As Long, ByVal usrId As Long) As String
		Dim xmlMngr As New Common.Data.XML.Manager
		AddInfo(xmlMngr, usrId, "", srchId, GlobSearchAction.getusrpms)
		Return svr.GetUsrPms(xmlMngr.Source)
	End Function

	''' <summary>
	''' Unlike SearchManager.SaveSearch, this takes no permission XML, so the request carries no
	''' usrPms table.
	''' </summary>
	Public Function SaveSearch(ByVal srchId As Long, _
								 ByVal newName As String, _
								 ByVal usrId As Long) As String
		Dim xmlMngr As New Common.Data.XML.Manager
		Dim res As String = ""
		AddInfo(xmlMngr, usrId, newName, srchId, GlobSearchAction.save)
		xmlMngr.AddTable("SearchList")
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
		svr.UploadSearch(xmlMngr.Source, res)
		Return res
	End Function

	''' <summary>
	''' Recursion follows srchIdx through srchFld14: with links 5→8 and 8→12, srchId 5 adds (5,8)
	''' and then (8,12). Only this level's result is returned, and srchId 0 falls through to the
	''' Boolean default False.
	''' </summary>
	Private Function AddSrchRel(ByRef xm As Common.Data.XML.Manager, _
								  ByVal srchId As Long) As Boolean
		Dim rs As Common.Data.Database.RecordSet = Nothing
		Dim hasNewRel As Boolean = False
		If srchId <> 0 Then
            rs = db.GetRecordSet("select idx, srchIdx from srchFld14 where idx = " & srchId)
            If Not rs Is Nothing Then
                While rs.ReadNext
                    If rs.ValNum("srchIdx") > 0 Then
                        xm.AddNew()
                        xm.ValStr("id") = rs.ValStr("idx")
                        xm.ValStr("srchId") = rs.ValStr("srchIdx")
                        AddSrchRel(xm, rs.ValNum("srchIdx"))
                        hasNewRel = True
                    End If
                End While
            End If
			Return hasNewRel
		End If
	End Function
	''' <summary>
	''' One SearchList row is added per visited id, stopping at srchIdx 0, so the chain 5→8→12→0
	''' gives three rows.
	''' </summary>
	Private Sub AddSearch(ByRef xm As Common.Data.XML.Manager, _
							ByVal srchId As Long)
		Dim rs As Common.Data.Database.RecordSet = Nothing
		If srchId <> 0 Then
			xm.AddNew()
			Dim result As String = ""
			xm.ValStr("srch") = result
            rs = db.GetRecordSet("select srchIdx from srchFld14 where idx = " & srchId)
            If Not rs Is Nothing Then
                While rs.ReadNext
                    AddSearch(xm, rs.ValNum("srchIdx"))
                End While
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only rows whose idx exceeds 999999 are deleted, table by table, from the 23 tables listed.
    ''' </summary>
    Public Sub RmGlobSrch()
        db.Execute("delete from SrchFld0 where idx > 999999")
        db.Execute("delete from SrchFld1 where idx > 999999")
        db.Execute("delete from SrchFld2 where idx > 999999")
        db.Execute("delete from SrchFld3 where idx > 999999")
        db.Execute("delete from SrchFld3_1 where idx > 999999")
        db.Execute("delete from SrchFld4 where idx > 999999")
        db.Execute("delete from SrchFld4_1 where idx > 999999")
        db.Execute("delete from SrchFld5 where idx > 999999")
        db.Execute("delete from SrchFld5_1 where idx > 999999")
        db.Execute("delete from SrchFld5_2 where idx > 999999")
        db.Execute("delete from SrchFld6 where idx > 999999")
        db.Execute("delete from SrchFld7 where idx > 999999")
        db.Execute("delete from SrchFld7_1 where idx > 999999")
        db.Execute("delete from SrchFld8 where idx > 999999")
        db.Execute("delete from SrchFld9 where idx > 999999")
        db.Execute("delete from SrchFld10 where idx > 999999")
        db.Execute("delete from SrchFld10_1 where idx > 999999")
        db.Execute("delete from SrchFld11 where idx > 999999")
        db.Execute("delete from SrchFld12 where idx > 999999")
        db.Execute("delete from SrchFld13 where idx > 999999")
        db.Execute("delete from SrchFld14 where idx > 999999")
        db.Execute("delete from SrchType where idx > 999999")
        db.Execute("delete from Srchidx where idx > 999999")
    End Sub
    ''' <summary>
    ''' The info table always has exactly one row, and the action enum is stored as its number.
    ''' </summary>
    Private Sub AddInfo(ByRef xm As Common.Data.XML.Manager, _
						  ByVal usrId As Long, _
						  ByVal srchNme As String, _
						  ByVal srchIdx As Long, _
                          ByVal act As GlobSearchAction)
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
