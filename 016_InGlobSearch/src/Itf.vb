''' <summary>
''' Itf ties one user id to three search managers built on the same search path and forwards each
''' call to one of them, adding the stored user id. Init must run first: it records the user and
''' builds SearchManager, SearchManager5 and SearchManager6. Until then CheckInitDone throws
''' SipNotInitializedException, and the wrappers outside the search5 region call it, directly or
''' through OpenSearch6. Methods ending in 6 go to SearchManager6 and exchange IxsaLix search
''' objects and hashtables. Unsuffixed methods go to SearchManager, except RmGlobSrch, which goes to
''' SearchManager5 with the methods ending in 5. The two XML conversion helpers use a SearchManager6
''' of their own and never touch the stored state.
''' </summary>
Public Class Itf
	'Class vars
	Private usrId As Long
	''' <summary>
	''' All three managers are created together by Init from the same search path and stay Nothing
	''' until it runs.
	''' </summary>
	Private srchMngr As SearchManager
	Private srchMngr5 As SearchManager5
	Private srchMngr6 As SearchManager6
	Private initDone As Boolean = False
	Public Function Init(ByVal cSrchPath As String, _
						 ByVal IUsrId As Long) As Boolean
		' A path rooted with a backslash, such as \data\srch, becomes .\data\srch, so every
		' manager gets it relative to the current directory instead of the drive root.
		If cSrchPath.StartsWith("\") Then
			cSrchPath = "." & cSrchPath
		End If
		Me.usrId = IUsrId
		Me.srchMngr = New SearchManager(cSrchPath)
		Me.srchMngr5 = New SearchManager5(cSrchPath)
		Me.srchMngr6 = New SearchManager6(cSrchPath)
		' The flag is set only after all three constructors return, so if one of them throws, the
		' exception propagates and the wrappers keep refusing to run.
		initDone = True
		Return True
	End Function

    Public Function XmlToSearchObject(inXmlStr As String) As IxsaLix.Types.Search.Object
        ' This builds a SearchManager6 of its own instead of using srchMngr6, so it can be called
        ' before Init.
        Dim tmpSrchMngr6 As New SearchManager6("")
        Return tmpSrchMngr6.SObjFromXml(inXmlStr)
    End Function

    Public Function SearchObjectToXml(inSObj As IxsaLix.Types.Search.Object) As String
        Dim tmpSrchMngr6 As New SearchManager6("")
        Return tmpSrchMngr6.CreateSearchXml(inSObj)
    End Function

    Public Sub SetUsrPms6(ByVal pmsXmlStr As String)
        CheckInitDone()
        Me.srchMngr6.SetUsrPms(pmsXmlStr, Me.usrId)
    End Sub

    Public Function GetUserPms6(ByVal srchId As Long) As String
        CheckInitDone()
        Return Me.srchMngr6.GetUserPms(srchId, Me.usrId)
    End Function

    Public Function RenameSearch6(ByVal srchId As Long, ByVal newName As String) As Boolean
        CheckInitDone()
        Return Me.srchMngr6.RenameSearch(Me.usrId, srchId, newName)
    End Function

    Public Function SaveSearch6(ByVal inSObj As IxsaLix.Types.Search.Object, ByRef resStr As String) As Boolean
        CheckInitDone()
        Return Me.srchMngr6.SaveSearch(inSObj, Me.usrId, resStr)
    End Function

    Public Function DeleteSearch6(ByVal inSObj As IxsaLix.Types.Search.Object, ByRef resStr As String) As Boolean
        CheckInitDone()
        Return Me.srchMngr6.DeleteSearch(Me.usrId, inSObj, resStr)
    End Function

    Public Function OpenSearch6(ByRef resStr As String) As Hashtable
        CheckInitDone()
        Return Me.srchMngr6.OpenSearch(Me.usrId, resStr, IxsaLix.Types.Search.SearchQueryType.listAll, -99)
    End Function

    ''' <summary>
    ''' Returns a SearchIndex table with one row per visible search, holding its id, name, owner id
    ''' and the permission value for the bound user.
    ''' </summary>
    Public Function OpenSearch6XML() As String
        Dim tmpResStr As String = ""
        ' The status text from OpenSearch6 is dropped; the init check happens inside that call.
        Dim tmpHt As Hashtable = OpenSearch6(tmpResStr)

        Dim iXmlMan As New Common.Data.XML.Manager
        iXmlMan.AddTable("SearchIndex")
        iXmlMan.AddField("id")
        iXmlMan.AddField("name")
        iXmlMan.AddField("owner")
        iXmlMan.AddField("pms")

        Dim curSObj As IxsaLix.Types.Search.Object
        ' Hashtable enumeration order is unspecified, so the rows are not sorted by id, and
        ' searches whose isVisible is False produce no row.
        For Each curSObj In tmpHt.Values
            If curSObj.isVisible Then
                iXmlMan.AddNew()
                iXmlMan.ValNum("id") = curSObj.id
                iXmlMan.ValStr("name") = curSObj.name
                iXmlMan.ValNum("owner") = curSObj.ownerId
                iXmlMan.ValNum("pms") = curSObj.Pms(Me.usrId)
            End If
        Next

        Return iXmlMan.Source
    End Function

    ''' <summary>
    ''' Differs from OpenSearch6 only in asking for listOwnVisible and in the fixed number passed
    ''' where OpenSearchSingle6 passes the search id.
    ''' </summary>
    Public Function OpenSearchList6(ByRef resStr As String) As Hashtable
        CheckInitDone()
        Return Me.srchMngr6.OpenSearch(Me.usrId, resStr, IxsaLix.Types.Search.SearchQueryType.listOwnVisible, -999)
    End Function

    Public Function OpenSearchSingle6(ByVal srchId As Long, ByRef resStr As String) As Hashtable
        CheckInitDone()
        Return Me.srchMngr6.OpenSearch(Me.usrId, resStr, IxsaLix.Types.Search.SearchQueryType.single, srchId)
    End Function

    ''' <summary>
    ''' usrPmsXml defaults to an empty string, in which case SearchManager.AddUserPms adds no
    ''' permission table to the request.
    ''' </summary>
    Public Function SaveSearch(ByVal srchId As Long, _
                                ByVal newName As String, _
                                Optional ByVal usrPmsXml As String = "") As String
		CheckInitDone()
		Return Me.srchMngr.SaveSearch(srchId, newName, Me.usrId, usrPmsXml)
	End Function
	Public Function GetUserPms(ByVal srchId As Long) As String
		CheckInitDone()
		Return Me.srchMngr.GetUserPms(srchId, Me.usrId)
	End Function
	Public Function ModifySearch(ByVal srchId As Long, _
								 ByVal newName As String) As String
		CheckInitDone()
		Return Me.srchMngr.ModifySearch(Me.usrId, srchId, newName)
	End Function

	Public Function OpenSearch() As ArrayList
		CheckInitDone()
		Return Me.srchMngr.OpenSearch(Me.usrId)
	End Function

	Public Function RenameSearch(ByVal srchId As Long, _
								 ByVal newName As String) As Boolean
		CheckInitDone()
		' The manager's RenameSearch returns nothing, so this always reports True, and a failure
		' can only surface as an exception.
		Me.srchMngr.RenameSearch(Me.usrId, srchId, newName)
		Return True
	End Function
	Public Sub SetUsrPms(ByVal pmsXmlStr As String)
		CheckInitDone()
		Me.srchMngr.SetUsrPms(pmsXmlStr)
	End Sub
	Public Function DeleteSearch(ByVal srchId As Long, _
								 ByRef resStr As String) As Boolean
		CheckInitDone()
		Return Me.srchMngr.DeleteSearch(Me.usrId, srchId, resStr)
	End Function
	''' <summary>
	''' Removal goes through SearchManager5, not SearchManager.
	''' </summary>
	Public Sub RmGlobSrch()
		CheckInitDone()
		Me.srchMngr5.RmGlobSrch()
	End Sub
	Public Sub CheckInitDone()
		If Not Me.initDone Then
			Throw New Common.Exceptions.SipNotInitializedException
		End If
	End Sub

#Region "search5 - wrapper to srchManager5"
	Public Function SaveSearch5(ByVal srchId As Long, _
								ByVal newName As String) As String
		Return Me.srchMngr5.SaveSearch(srchId, newName, Me.usrId)
	End Function
	Public Function GetUserPms5(ByVal srchId As Long) As String
		Return Me.srchMngr5.GetUserPms(srchId, Me.usrId)
	End Function
	Public Function ModifySearch5(ByVal srchId As Long, _
								  ByVal newName As String) As String
		Return Me.srchMngr5.ModifySearch(Me.usrId, srchId, newName)
	End Function
	Public Function OpenSearch5() As String
		Return Me.srchMngr5.OpenSearch(Me.usrId)
	End Function
	Public Function RenameSearch5(ByVal srchId As Long, _
								  ByVal newName As String) As Boolean
		Me.srchMngr5.RenameSearch(Me.usrId, srchId, newName)
		Return True
	End Function
	Public Sub SetUsrPms5(ByVal pmsXmlStr As String)
		Me.srchMngr5.SetUsrPms(pmsXmlStr)
	End Sub
	Public Function DeleteSearch5(ByVal srchId As Long, _
								  ByRef resStr As String) As Boolean
		Return Me.srchMngr5.DeleteSearch(Me.usrId, srchId, resStr)
	End Function
#End Region

End Class
