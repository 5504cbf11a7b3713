' Client-side wrapper that turns group, member and term operations into XML requests for a server
' and turns the XML replies into object graphs. Each request follows the same path. A builder
' writes an "info" table holding a numeric action and the user id, plus extra tables for id lists.
' SimpleInterface.ExecuteProcess sends it and fills an output string, and a Parse method or a
' status check reads the reply. The nested UserAssGroup, Ass and SipStdTerm objects keep the
' UserAss that created them and call back into it to load details, so their requests use its
' m_userId. Most parsers throw System.Exception on invalid XML; ParseTerms and GetAssFromAtId
' return empty arrays instead.
Imports System.ServiceModel
Imports System.Text
Imports Common.Data.XML

Public Class UserAss
    Inherits ServerCommClass

    ''' <summary>
    ''' Group record built by the parsers. ID and IsPublic are fixed at construction, while Name can
    ''' change through OnRenamed. Members and terms are not stored; they are fetched through the
    ''' owning UserAss on each call.
    ''' </summary>
    Public Class UserAssGroup
        Protected m_id As Long
        Protected m_isPublic As Boolean
        Protected m_name As String
        Protected m_userAss As UserAss

        Sub New(ByVal id As Long, ByVal ispublic As Boolean, ByVal name As String, ByVal userAss As UserAss)
            m_id = id
            m_isPublic = ispublic
            m_userAss = userAss
            m_name = name
        End Sub

        ReadOnly Property ID() As Long
            Get
                ID = m_id
            End Get
        End Property
        ReadOnly Property IsPublic() As Boolean
            Get
                IsPublic = m_isPublic
            End Get
        End Property
        ReadOnly Property Name() As String
            Get
                Name = m_name
            End Get
        End Property
        ''' <summary>
        ''' Changes the cached name only. No request is sent, unlike UserAss.RenameGroup.
        ''' </summary>
        Public Sub OnRenamed(ByVal newName As String)
            m_name = newName
        End Sub


        ''' <summary>
        ''' Sends a new request (action 2, through GetDetails) on every call; the result is not
        ''' cached.
        ''' </summary>
        Public Function GetAss() As Ass()
            GetAss = m_userAss.GetDetails(m_id)
        End Function

        ''' <summary>
        ''' Also uncached: each call asks the server for this group's terms through
        ''' GetStdTermsFromAgID (action 12).
        ''' </summary>
        Public Function GetSipStdTerms() As SipStdTerm()
            GetSipStdTerms = m_userAss.GetStdTermsFromAgID(m_id)
        End Function
    End Class

    ''' <summary>
    ''' Pairs a referenced SipStdTerm with a count. ParseTerms creates these from RefLst rows and
    ''' stores the row's cnt as SharedFamCnt.
    ''' </summary>
    Public Class SipStdRef
        Protected m_sharedFamCnt As Integer
        Protected m_assTerm As SipStdTerm
        Sub New(ByVal assTerm As SipStdTerm, ByVal sharedFamCnt As Integer)
            m_sharedFamCnt = sharedFamCnt
            m_assTerm = assTerm
        End Sub

        Property SharedFamCnt() As Integer
            Get
                SharedFamCnt = m_sharedFamCnt
            End Get
            Set(ByVal value As Integer)
                m_sharedFamCnt = value
            End Set
        End Property

        Property AssTerm() As SipStdTerm
            Get
                AssTerm = m_assTerm
            End Get
            Set(ByVal value As SipStdTerm)
                m_assTerm = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Member record with an auid and a name. m_rel collects agid values from relation rows in
    ''' ParseAssAndRel, so IsRel reports whether any relation was recorded.
    ''' </summary>
    Public Class Ass
        Protected m_userass As UserAss
        Protected m_auid As Long
        Protected m_ass As String
        ''' <summary>
        ''' Can hold the same agid more than once because AddRel does not check for duplicates;
        ''' RemoveRel therefore loops.
        ''' </summary>
        Protected m_rel As List(Of Integer)

        Sub New(ByVal userass As UserAss, ByVal auid As Long, ByVal ass As String)
            m_userass = userass
            m_auid = auid
            m_ass = ass
            m_rel = New List(Of Integer)
        End Sub


        ReadOnly Property AuId() As Long
            Get
                AuId = m_auid
            End Get
        End Property
        ReadOnly Property Name() As String
            Get
                Name = m_ass
            End Get
        End Property
        Public Sub AddRel(ByVal agid As Integer)
            m_rel.Add(agid)
        End Sub
        Public Function IsRel() As Boolean
            IsRel = (m_rel.Count > 0)
        End Function
        ''' <summary>
        ''' Appends rather than replaces, so one caller list can gather relations from several
        ''' objects. Duplicates are kept.
        ''' </summary>
        Public Sub CopyAgidRelToList(ByVal relLst As List(Of Integer))
            For Each rel As Integer In m_rel
                relLst.Add(rel)
            Next
        End Sub
        ''' <summary>
        ''' List.Remove drops only the first match and returns False once none is left, so the empty
        ''' loop repeats until every copy of agid is gone. Example: relations {3,5,3} with agid 3
        ''' become {5} after three Remove calls, the last of which returns False.
        ''' </summary>
        Public Sub RemoveRel(ByVal agid As Long)
            Do While (m_rel.Remove(agid))

            Loop
        End Sub
    End Class


    ''' <summary>
    ''' Term record keyed by atid, with a name, a count (famcnt), a result count and a rank.
    ''' Applicants arrive in one of two ways: ParseTerms pushes them in through AddApplicant, or the
    ''' first GetApplicants call loads them from the server. Partner references come only from
    ''' AddPartnerApplicant.
    ''' </summary>
    Public Class SipStdTerm
        Protected m_userass As UserAss
        Protected m_atid As Integer
        Protected m_name As String
        Protected m_famcnt As Integer
        ''' <summary>
        ''' Set only by the constructor and read back by GetResultFamCnt. ParseSipStdAndRel fills it
        ''' from rcnt; the other parsers pass 0.
        ''' </summary>
        Protected m_resultCnt As Integer
        ''' <summary>
        ''' Stays 0 unless set. ParseSipStdAndRel numbers terms from 1 in reply order.
        ''' </summary>
        Protected m_rank As Integer
        Protected m_rel As List(Of Integer)
        ''' <summary>
        ''' Nothing until the first GetApplicants or AddApplicant call. GetApplicants treats Nothing
        ''' as the sign that it must load from the server.
        ''' </summary>
        Protected m_applicants As List(Of Ass)
        Protected m_partnerApplicants As List(Of SipStdRef)

        Sub New(ByVal userass As UserAss, ByVal atid As Integer, ByVal name As String, ByVal famcnt As Integer, ByVal resultCnt As Integer)
            m_userass = userass
            m_atid = atid
            m_name = name
            m_famcnt = famcnt
            m_resultCnt = resultCnt
            m_rel = New List(Of Integer)
            m_partnerApplicants = New List(Of SipStdRef)
        End Sub
        Property AtId() As Integer
            Get
                AtId = m_atid
            End Get
            Set(ByVal value As Integer)
                m_atid = value
            End Set
        End Property
        Property Name() As String
            Get
                Name = m_name
            End Get
            Set(ByVal value As String)
                m_name = value
            End Set
        End Property
        Property FamCnt() As Integer
            Get
                FamCnt = m_famcnt
            End Get
            Set(ByVal value As Integer)
                m_famcnt = value
            End Set
        End Property
        ''' <summary>
        ''' Loads once. The first call sends a search for this single atid (action 2, through
        ''' GetAssFromAtId) and caches the list; later calls return a new array copied from the
        ''' cache. If AddApplicant ran first, the list already exists, so no request is made and
        ''' only the added applicants are returned.
        ''' </summary>
        Public Function GetApplicants() As Ass()
            If (m_applicants Is Nothing) Then
                Dim atIds As Long() = New Long() {m_atid}
                m_applicants = New List(Of Ass)
                m_applicants.AddRange(m_userass.GetAssFromAtId(atIds))
            End If
            GetApplicants = m_applicants.ToArray
        End Function

        ''' <summary>
        ''' Creates the list when it is still Nothing. Doing so also stops GetApplicants from
        ''' loading from the server later.
        ''' </summary>
        Public Sub AddApplicant(ByVal a As Ass)
            If (m_applicants Is Nothing) Then
                m_applicants = New List(Of Ass)
            End If
            m_applicants.Add(a)
        End Sub

        Public Function GetPartnerApplicants() As SipStdRef()
            GetPartnerApplicants = m_partnerApplicants.ToArray
        End Function

        ''' <summary>
        ''' Each call adds a new SipStdRef, even when the same term is added again.
        ''' </summary>
        Public Sub AddPartnerApplicant(ByVal assterm As SipStdTerm, ByVal sharedFamCnt As Integer)
            If (m_partnerApplicants Is Nothing) Then
                m_partnerApplicants = New List(Of SipStdRef)
            End If
            m_partnerApplicants.Add(New SipStdRef(assterm, sharedFamCnt))
        End Sub

        Function GetResultFamCnt() As Integer
            GetResultFamCnt = m_resultCnt
        End Function

        Property Rank() As Integer
            Get
                Rank = m_rank
            End Get
            Set(ByVal value As Integer)
                m_rank = value
            End Set
        End Property
        Public Sub AddRel(ByVal agid As Integer)
            m_rel.Add(agid)
        End Sub
        Public Function IsRel() As Boolean
            IsRel = (m_rel.Count > 0)
        End Function

        Public Sub CopyAgidRelToList(ByVal relLst As List(Of Integer))
            For Each rel As Integer In m_rel
                relLst.Add(rel)
            Next
        End Sub

        ''' <summary>
        ''' Not cached, unlike GetApplicants. Every call sends action 17 through
        ''' GetAssAndRelFromAtId, and the returned Ass objects carry their agid relations.
        ''' </summary>
        Public Function GetAss() As Ass()
            GetAss = m_userass.GetAssAndRelFromAtId(m_atid)
        End Function

        Public Sub RemoveRel(ByVal agid As Long)
            Do While (m_rel.Remove(agid))

            Loop
        End Sub
    End Class

    ''' <summary>
    ''' Holder for one group and its members, filled by ParseGroupsAndAss. The fields are public,
    ''' and grp stays Nothing until the parser sets it.
    ''' </summary>
    Public Class GroupAndAss
        Public grp As UserAssGroup
        Public ass As List(Of UserAss.Ass)
        Sub New()
            ass = New List(Of UserAss.Ass)
        End Sub
    End Class


    ''' <summary>
    ''' Stores the user id that later requests write into their usrid field.
    ''' </summary>
    Public Sub New(ByVal usrId As Integer)
        m_userId = usrId
    End Sub

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Sends the id list with action 20 and returns the raw reply XML. When reached through
    ''' GetAtTermsByAuId, ParseTerms turns that reply into terms.
    ''' </summary>
    Public Function GetTermAuidXML(ByVal auids As List(Of Long)) As String
        Dim indata As String = GetTermAuidXMLXML(auids, m_userId)
        Dim data As String = ""
        Dim errCode As Long
        SimpleInterface.ExecuteProcess(ServerObject.Type.UserAss, indata, data, errCode, False, False)
        Return data
    End Function


    ''' <summary>
    ''' Requests the user's groups from the server and parses them.
    ''' </summary>
    ''' <returns>array of UserAssGroup objects populated from the xml returned by the server</returns>
    ''' <remarks>Calls ParseGroups or ParseAssGroups to parse the xml from the server</remarks>
    Public Function GetAll(Optional ByVal loadEnireTree As Object = False) As UserAssGroup()
        ' loadEnireTree is an Object passed through CBool, so it accepts True/False or values
        ' CBool converts, such as "True" or 1. A value CBool cannot convert throws
        ' InvalidCastException.
        CheckUsrId()
        Dim inxml As String
        Dim errCode As Long
        ' True path: action 5 with both flags set, parsed by ParseGroups, whose groups always have
        ' IsPublic False. False path: action 1, parsed by ParseAssGroups, which reads a permission
        ' column.
        If CBool(loadEnireTree) Then
            inxml = GetGroupsXMLFromServer(True, True)
            GetAll = ParseGroups(inxml)
        Else
            inxml = GetAllAssGroupsXML(m_userId)
            Dim outxml As String = ""
            SimpleInterface.ExecuteProcess(ServerObject.Type.UserAss, inxml, outxml, errCode, False, False)
            GetAll = ParseAssGroups(outxml)
        End If

    End Function

    ''' <summary>
    ''' Reads rows of the userassgrp table. A missing table or invalid XML throws; an empty table
    ''' yields an empty array, not Nothing.
    ''' </summary>
    Protected Function ParseAssGroups(ByVal inXml As String) As UserAssGroup()
        Dim xmlmngr As New Common.Data.XML.Manager(inXml)
        ParseAssGroups = Nothing
        If (xmlmngr.IsValid) Then
            Dim groups As New List(Of UserAssGroup)

            If (Not xmlmngr.SetTable("userassgrp")) Then Throw New System.Exception("Server returned invalid xml")
            Do While (xmlmngr.Next)
                Dim pms As Boolean = False
                Dim id As Long = xmlmngr.ValNum("id")
                Dim name As String = xmlmngr.ValStr("name")
                ' Only the value 1 marks the group public; 0 or any other number leaves it False.
                If xmlmngr.ValNum("permission") = 1 Then
                    pms = True
                End If
                groups.Add(New UserAssGroup(id, pms, name, Me))
            Loop
            ParseAssGroups = groups.ToArray
        Else
            Throw New System.Exception("Server returned invalid xml")
        End If
    End Function

    Public Function GetDetails(ByVal agid As Long) As Ass()
        CheckUsrId()
        Dim indata As String = GetAssGroupXML(m_userId, agid)
        Dim data As String = ""
        Dim errCode As Long
        SimpleInterface.ExecuteProcess(ServerObject.Type.UserAss, indata, data, errCode, False, False)
        Return ParseDetails(data)
    End Function

    ''' <summary>
    ''' Unlike ParseAssGroups, the SetTable result is discarded, so a reply without an assunis table
    ''' does not throw here. Invalid XML still throws.
    ''' </summary>
    Protected Function ParseDetails(ByVal inXml As String) As Ass()
        Dim xmlmngr As New Common.Data.XML.Manager(inXml)
        ParseDetails = Nothing
        If (xmlmngr.IsValid) Then
            Dim assList As New List(Of Ass)
            Dim id As Long
            Dim m_assitem As String

            Call xmlmngr.SetTable("assunis")
            Do While (xmlmngr.Next)
                id = xmlmngr.ValNum("auid")
                m_assitem = xmlmngr.ValStr("ass")
                assList.Add(New Ass(Me, id, m_assitem))
            Loop
            ParseDetails = assList.ToArray
        Else
            Throw New System.Exception("Server returned invalid xml")
        End If
    End Function
    ''' <summary>
    ''' An empty list makes the three-argument version skip AddToGrp, so only one request is sent.
    ''' </summary>
    Public Function CreateNew(ByVal groupName As String, ByVal netwPms As Long) As Long
        Dim auIdlst As New List(Of Long)
        Return CreateNew(groupName, netwPms, auIdlst)
    End Function

    ''' <summary>
    ''' Sends two requests in sequence. The create request (action 3) returns the new id in the
    ''' first assgroup row. Then, only when auIdList is non-empty, AddToGrp adds members under that
    ''' id. If the second request throws, the group created by the first is not undone here.
    ''' </summary>
    Public Function CreateNew(ByVal groupName As String, ByVal netwPms As Long, ByVal auIdList As List(Of Long)) As Long
        CheckUsrId()
        Dim indata As String = GetSaveAssGroupXml(m_userId, groupName, netwPms)
        Dim outdata As String = ""
        Dim errCode As Long
        SimpleInterface.ExecuteProcess(ServerObject.Type.UserAss, indata, outdata, errCode, False, False)

        Dim xmlmngr As New Common.Data.XML.Manager(outdata)
        Dim id As Long
        If (xmlmngr.IsValid) Then
            xmlmngr.SetTable("assgroup")
            xmlmngr.Next()
            id = xmlmngr.ValNum("id")
            ' The status expected for this action is CREATED. Rename, delete, add and remove pass
            ' RENAMED, DELETED, OK and REMOVED.
            CheckStatus(xmlmngr, "CREATED")
        Else
            ' On invalid XML the raw reply text becomes the exception message.
            Throw New System.Exception(outdata)
        End If
        If auIdList.Count > 0 Then
            AddToGrp(id, auIdList)
        End If
        CreateNew = id
    End Function


    ''' <summary>
    ''' Sends agid, the new name and netwPms in a separate RenameG table (action 10). Existing
    ''' UserAssGroup objects keep their old Name until OnRenamed is called on them.
    ''' </summary>
    Public Sub RenameGroup(ByVal agid As Long, ByVal newgroupName As String, ByVal netwPms As Long)
        CheckUsrId()
        Dim indata As String = GetRenameGroupXML(m_userId, agid, newgroupName, netwPms)
        Dim outdata As String = ""
        Dim errCode As Long
        SimpleInterface.ExecuteProcess(ServerObject.Type.UserAss, indata, outdata, errCode, False, False)

        Dim xmlmngr As New Common.Data.XML.Manager(outdata)
        If (xmlmngr.IsValid) Then
            xmlmngr.SetTable("status")
            CheckStatus(xmlmngr, "RENAMED")
        Else
            Throw New System.Exception(outdata)
        End If

    End Sub

    ''' <summary>
    ''' Action 4, with the group id in an assgroup row. The status is checked on that assgroup
    ''' table, not on a status table as in the rename.
    ''' </summary>
    Public Sub DeleteAssGroup(ByVal grpid As Long)
        CheckUsrId()
        Dim indata As String = DeleteAssGroupXML(m_userId, grpid)
        Dim outdata As String = ""
        Dim errCode As Long
        SimpleInterface.ExecuteProcess(ServerObject.Type.UserAss, indata, outdata, errCode, False, False)

        Dim xmlmngr As New Common.Data.XML.Manager(outdata)
        If (xmlmngr.IsValid) Then
            xmlmngr.SetTable("assgroup")
            CheckStatus(xmlmngr, "DELETED")
        Else
            Throw New System.Exception(outdata)
        End If
    End Sub


#Region "XML"


    ''' <summary>
    ''' Writes two tables: info (usrid and action) and assgroup holding a single id row. The usrid
    ''' field is filled from the UserId property.
    ''' </summary>
    Protected Function DeleteAssGroupXML(ByVal usrid As Long, ByVal grpid As Long) As String
        Dim xmlmngr As New Common.Data.XML.Manager
        xmlmngr.AddTable("info")
        xmlmngr.AddNew()
        xmlmngr.ValNum("usrid") = UserId
        xmlmngr.ValNum("action") = 4
        xmlmngr.AddTable("assgroup")
        xmlmngr.AddNew()
        xmlmngr.ValNum("id") = grpid
        DeleteAssGroupXML = xmlmngr.Source
    End Function


    ''' <summary>
    ''' Shared, so the user id must be passed in. The request is only the info row with action 1.
    ''' </summary>
    Protected Shared Function GetAllAssGroupsXML(ByVal userId As Long) As String
        Dim xmlmngr As New Common.Data.XML.Manager()
        xmlmngr.AddTable("info")
        xmlmngr.AddNew()
        xmlmngr.ValNum("usrid") = userId
        xmlmngr.ValNum("action") = 1
        Return xmlmngr.Source
    End Function

    ''' <summary>
    ''' Action 2 carries agid as a number in the info row itself, with no second table.
    ''' </summary>
    Protected Shared Function GetAssGroupXML(ByVal userId As Long, ByVal agid As Long) As String
        Dim xmlmngr As New Common.Data.XML.Manager
        xmlmngr.AddTable("info")
        xmlmngr.AddNew()
        xmlmngr.ValNum("usrid") = userId
        xmlmngr.ValNum("action") = 2
        xmlmngr.ValNum("agid") = agid
        Return xmlmngr.Source
    End Function

    ''' <summary>
    ''' Action 3. The group name goes into the string field grpNme and the permission value into
    ''' netpms.
    ''' </summary>
    Protected Shared Function GetSaveAssGroupXml(ByVal userId As Long, ByVal grpNme As String, ByVal netwPms As Long) As String
        Dim xmlmngr As New Common.Data.XML.Manager
        xmlmngr.AddTable("info")
        xmlmngr.AddNew()
        xmlmngr.ValNum("usrid") = userId
        xmlmngr.ValNum("action") = 3
        xmlmngr.ValStr("grpNme") = grpNme
        xmlmngr.ValNum("netpms") = netwPms
        Return xmlmngr.Source
    End Function

    ''' <summary>
    ''' Adds members by auid (action 6, assrel rows). AddAtToGrp is the counterpart for atid values.
    ''' </summary>
    Public Sub AddToGrp(ByVal agid As Long, ByVal auids As List(Of Long))
        CheckUsrId()
        Dim indata As String = GetAssToGrpXml(m_userId, agid, auids)
        Dim outdata As String = ""
        Dim errCode As Long
        SimpleInterface.ExecuteProcess(ServerObject.Type.UserAss, indata, outdata, errCode, False, False)

        Dim xmlmngr As New Common.Data.XML.Manager(outdata)
        If (xmlmngr.IsValid) Then
            xmlmngr.SetTable("status")
            CheckStatus(xmlmngr, "OK")
        Else
            Throw New System.Exception(outdata)
        End If
    End Sub

    ''' <summary>
    ''' Copies the array into a list and delegates, so both overloads send the same request. Passing
    ''' Nothing as atids throws from the For Each.
    ''' </summary>
    Public Sub RemoveAtFromGrp(ByVal agid As Long, ByVal atids As Long())
        Dim lst As New List(Of Long)
        For Each atid As Long In atids
            lst.Add(atid)
        Next
        RemoveAtFromGrp(agid, lst)
    End Sub


    ''' <summary>
    ''' Removes terms by atid (action 9) and expects REMOVED. RemoveAuidsFromGrp does the same for
    ''' auids with action 18.
    ''' </summary>
    Public Sub RemoveAtFromGrp(ByVal agid As Long, ByVal atlst As List(Of Long))
        CheckUsrId()
        Dim indata As String = GetRemoveXML(m_userId, agid, atlst)
        Dim outdata As String = ""
        Dim errCode As Long
        SimpleInterface.ExecuteProcess(ServerObject.Type.UserAss, indata, outdata, errCode, False, False)

        Dim xmlmngr As New Common.Data.XML.Manager(outdata)
        If (xmlmngr.IsValid) Then
            xmlmngr.SetTable("status")
            CheckStatus(xmlmngr, "REMOVED")
        Else
            Throw New System.Exception(outdata)
        End If
    End Sub

    ''' <summary>
    ''' agid is written as a string (CStr) here, while several other builders use ValNum. Each atid
    ''' becomes its own assterm row, so an empty list adds no rows.
    ''' </summary>
    Private Function GetRemoveXML(ByVal usrid As Long, ByVal agid As Long, ByVal lst As List(Of Long)) As String
        Dim xmlmngr As New Common.Data.XML.Manager
        xmlmngr.AddTable("info")
        xmlmngr.AddNew()
        xmlmngr.ValNum("usrid") = usrid
        xmlmngr.ValNum("action") = 9
        xmlmngr.ValStr("agid") = CStr(agid)
        xmlmngr.AddTable("assterm")
        For Each l As Long In lst
            xmlmngr.AddNew()
            xmlmngr.ValNum("atid") = l
        Next
        Return xmlmngr.Source
    End Function


    ''' <summary>
    ''' Array overload that copies into a list and delegates, like RemoveAtFromGrp.
    ''' </summary>
    Public Sub AddAtToGrp(ByVal agid As Long, ByVal atids As Long())
        Dim lst As New List(Of Long)
        For Each atid As Long In atids
            lst.Add(atid)
        Next
        AddAtToGrp(agid, lst)
    End Sub

    ''' <summary>
    ''' Action 7 with atid rows; expects status OK.
    ''' </summary>
    Public Sub AddAtToGrp(ByVal agid As Long, ByVal atids As List(Of Long))
        CheckUsrId()
        Dim indata As String = GetAtToGrpXml(m_userId, agid, atids)
        Dim outdata As String = ""
        Dim errCode As Long
        SimpleInterface.ExecuteProcess(ServerObject.Type.UserAss, indata, outdata, errCode, False, False)

        Dim xmlmngr As New Common.Data.XML.Manager(outdata)
        If (xmlmngr.IsValid) Then
            xmlmngr.SetTable("status")
            CheckStatus(xmlmngr, "OK")
        Else
            Throw New System.Exception(outdata)
        End If
    End Sub

    ''' <summary>
    ''' Action 12. The reply goes to ParseSipStdGroups, which throws if the autoassgrps table is
    ''' missing.
    ''' </summary>
    Public Function GetStdTermsFromAgID(ByVal agid As Long) As SipStdTerm()
        CheckUsrId()
        Dim indata As String = GetStdTermsFromAgIDXml(m_userId, agid)
        Dim outdata As String = ""
        Dim errCode As Long
        SimpleInterface.ExecuteProcess(ServerObject.Type.UserAss, indata, outdata, errCode, False, False)
        GetStdTermsFromAgID = ParseSipStdGroups(outdata)
    End Function

    ''' <summary>
    ''' The ids are passed straight to GetTermAuidXML, which writes them as auid rows. The reply is
    ''' parsed with sort True.
    ''' </summary>
    Function GetAtTermsByAuId(ByVal atids As List(Of Long)) As SipStdTerm()
        GetAtTermsByAuId = ParseTerms(GetTermAuidXML(atids), True)
    End Function


    ''' <summary>
    ''' Like GetRemoveXML, this sends agid as a string field in the info row.
    ''' </summary>
    Protected Function GetStdTermsFromAgIDXml(ByVal userId As Long, ByVal agid As Long) As String
        Dim xmlmngr As New Common.Data.XML.Manager()
        xmlmngr.AddTable("info")
        xmlmngr.AddNew()
        xmlmngr.ValNum("usrid") = userId
        xmlmngr.ValNum("action") = 12
        xmlmngr.ValStr("agid") = CStr(agid)
        Return xmlmngr.Source
    End Function

    ''' <summary>
    ''' Each auid becomes one assrel row, after an info row with action 6.
    ''' </summary>
    Protected Function GetAssToGrpXml(ByVal userId As Long, ByVal agid As Long, ByVal auidlist As List(Of Long)) As String
        Dim xmlmngr As New Common.Data.XML.Manager()
        xmlmngr.AddTable("info")
        xmlmngr.AddNew()
        xmlmngr.ValNum("usrid") = userId
        xmlmngr.ValNum("action") = 6
        xmlmngr.ValStr("agid") = CStr(agid)
        xmlmngr.AddTable("assrel")
        For Each auid As Long In auidlist
            xmlmngr.AddNew()
            xmlmngr.ValNum("auid") = auid
        Next
        Return xmlmngr.Source
    End Function

    ''' <summary>
    ''' Same shape as GetAssToGrpXml, but with action 7 and table assterm, and the ids written to
    ''' atid.
    ''' </summary>
    Protected Function GetAtToGrpXml(ByVal userId As Long, ByVal agid As Long, ByVal auidlist As List(Of Long)) As String
        Dim xmlmngr As New Common.Data.XML.Manager()
        xmlmngr.AddTable("info")
        xmlmngr.AddNew()
        xmlmngr.ValNum("usrid") = userId
        xmlmngr.ValNum("action") = 7
        xmlmngr.ValStr("agid") = CStr(agid)
        xmlmngr.AddTable("assterm")
        For Each auid As Long In auidlist
            xmlmngr.AddNew()
            xmlmngr.ValNum("atid") = auid
        Next
        Return xmlmngr.Source
    End Function

    ''' <summary>
    ''' The new name and permission go into a separate RenameG row rather than the info row. usrid
    ''' is taken from the UserId property.
    ''' </summary>
    Private Function GetRenameGroupXML(ByVal m_userId As Integer, ByVal agid As Long, ByVal newgroupName As String, ByVal netwPms As Long) As String
        Dim xmlmngr As New Common.Data.XML.Manager()
        xmlmngr.AddTable("info")
        xmlmngr.AddNew()
        xmlmngr.ValNum("usrid") = UserId
        xmlmngr.ValNum("action") = 10
        xmlmngr.AddTable("RenameG")
        xmlmngr.AddNew()
        xmlmngr.ValNum("agid") = agid
        xmlmngr.ValStr("newName") = newgroupName
        xmlmngr.ValNum("netwPms") = netwPms
        Return xmlmngr.Source
    End Function

    ''' <summary>
    ''' Both flags are always True. ParseTerms, which reads this reply, looks for RefTerms and
    ''' AssUni tables as well as Terms.
    ''' </summary>
    Private Function GetTermAuidXMLXML(ByVal auids As List(Of Long), ByVal usrId As Integer) As String
        Dim xmlmngr As New Common.Data.XML.Manager()
        xmlmngr.AddTable("info")
        xmlmngr.AddNew()
        xmlmngr.ValNum("usrid") = usrId
        xmlmngr.ValNum("action") = 20
        xmlmngr.ValBool("withRef") = True
        xmlmngr.ValBool("withUni") = True
        xmlmngr.AddTable("auids")
        For Each auid As Long In auids
            xmlmngr.AddNew()
            xmlmngr.ValNum("auid") = auid
        Next
        Return xmlmngr.Source
    End Function

#End Region


    ''' <summary>
    ''' Single-atid search (action 1) sent to the SipServerClassification server object, parsed by
    ''' ParseTerms.
    ''' </summary>
    Public Function Search(ByVal srchExp As String, ByVal atId As Long) As SipStdTerm()
        Return ParseTerms(SvrSearch(srchExp, atId, 1), True)
    End Function


    ''' <summary>
    ''' Builds terms in stages keyed by id. Terms rows become the result set. RefTerms rows become
    ''' terms that can only be referenced. AssUni rows become Ass objects. AssRel rows then link
    ''' members to result terms, and RefLst rows add partner references. Invalid XML or missing
    ''' tables yield fewer or no terms rather than an exception.
    ''' </summary>
    Private Function ParseTerms(ByVal inxml As String, ByVal sort As Boolean) As SipStdTerm()
        Dim xmlmngr As New Manager(inxml)
        Dim auDict As New Dictionary(Of Long, Ass)
        Dim atDict As New Dictionary(Of Long, SipStdTerm)
        Dim referncedAtDict As New Dictionary(Of Long, SipStdTerm)
        If xmlmngr.IsValid Then
            If xmlmngr.SetTable("Terms") Then
                Do While xmlmngr.Next
                    ' Duplicate atid rows are ignored, so the first row's name and cnt are kept.
                    If Not atDict.ContainsKey(xmlmngr.ValNum("atid")) Then
                        atDict.Add(xmlmngr.ValNum("atid"), new SipStdTerm(me, xmlmngr.ValNum("atid"), xmlmngr.ValStr("name"), xmlmngr.ValNum("cnt"), 0))
                    End If
                Loop
            End If
            If xmlmngr.SetTable("RefTerms") Then
                Do While xmlmngr.Next
                    If Not referncedAtDict.ContainsKey(xmlmngr.ValNum("atid")) Then
                        referncedAtDict.Add(xmlmngr.ValNum("atid"), new SipStdTerm(me, xmlmngr.ValNum("atid"), xmlmngr.ValStr("name"), xmlmngr.ValNum("cnt"), 0))
                    End If
                Loop
            End If

            If xmlmngr.SetTable("AssUni") Then
                Do While xmlmngr.Next
                    ' There is no duplicate check here, so a repeated auid makes Dictionary.Add
                    ' throw ArgumentException.
                    auDict.Add(xmlmngr.ValNum("auid"), new Ass(me,xmlmngr.ValNum("auid"), xmlmngr.ValStr("name")))
                Loop
            End If
            If xmlmngr.SetTable("AssRel") Then
                Do While xmlmngr.Next
                    Dim atid As Long= xmlmngr.ValNum("atid")
                    Dim auid As Long= xmlmngr.ValNum("auid")
                    ' Rows whose atid or auid was not read earlier are skipped. The stage order
                    ' therefore matters: Terms and AssUni must be read before AssRel.
                    If atDict.ContainsKey(atid) And auDict.ContainsKey(auid) Then
                        atDict(atid).AddApplicant(auDict(auid))
                    End If
                Loop
            End If
            If xmlmngr.SetTable("RefLst") Then
                Do While xmlmngr.Next
                    Dim m_atid As Long= xmlmngr.ValNum("atid")
                    Dim refid As Long = xmlmngr.ValNum("refid")
                    Dim refid_cnt as Integer = xmlmngr.ValNum("cnt")
                    ' When refid is in both dictionaries, the RefTerms object is used. Otherwise a
                    ' refid that is itself a result term links two result terms. Example: a row
                    ' with atid 5, refid 9 and cnt 3, where 9 came from RefTerms, gives term 5 a
                    ' SipStdRef to term 9 with SharedFamCnt 3.
                    If atDict.ContainsKey(m_atid) and referncedAtDict.ContainsKey(refid) Then
                        atDict(m_atid).AddPartnerApplicant(referncedAtDict(refid),  refid_cnt)
                    ElseIf atDict.ContainsKey(m_atid) and atDict.ContainsKey(refid) Then
                        atDict(m_atid).AddPartnerApplicant(atDict(refid),  refid_cnt)
                    End If
                Loop
            End If
        End If
        ' The array follows the dictionary's enumeration order, which .NET does not guarantee to
        ' match reply order.
        Return  atDict.Values.ToArray
    End Function


    ''' <summary>
    ''' Only groups are returned. Each gets IsPublic False because no permission column is read
    ''' here. A repeated group id throws from Dictionary.Add, and invalid XML throws.
    ''' </summary>
    Public Function ParseGroups (ByVal xml As String) As UserAssGroup()
        Dim xmlmngr As New Manager(xml)
        Dim grpdel As New Dictionary(Of Long, UserAssGroup)
        Dim atdel As New Dictionary(Of Long, SipStdTerm)
        Dim referncedAtDel As New Dictionary(Of Long, SipStdTerm)
        Dim audel As New Dictionary(Of Long, Ass)
        If xmlmngr.IsValid Then
            If xmlmngr.SetTable("groups") Then
                Do While xmlmngr.Next
                    Dim id As Long =  xmlmngr.ValNum ("id")
                    grpdel.Add(id, new UserAssGroup(id, false,xmlmngr.ValStr("name"), me))
                Loop
            End If
            If xmlmngr.SetTable("Terms") Then
                Do While xmlmngr.Next
                    If Not atdel.ContainsKey(xmlmngr.ValNum("atid")) Then
                        atdel.Add(xmlmngr.ValNum("atid"), new SipStdTerm(me, xmlmngr.ValNum("atid"), xmlmngr.ValStr("name"), xmlmngr.ValNum("cnt"), 0))
                    End If
                Loop
            End If
            If xmlmngr.SetTable("RefTerms") Then
                Do While xmlmngr.Next
                    If Not referncedAtDel.ContainsKey(xmlmngr.ValNum("atid")) Then
                        referncedAtDel.Add(xmlmngr.ValNum("atid"), new SipStdTerm(me, xmlmngr.ValNum("atid"), xmlmngr.ValStr("name"), xmlmngr.ValNum("cnt"), 0))
                    End If
                Loop
            End If
            If xmlmngr.SetTable("AssUni") Then
                Do While xmlmngr.Next
                    Dim auid As Long = xmlmngr.ValNum("auid")
                    If Not audel.ContainsKey(auid) Then
                         audel.Add(auid, new Ass(me, auid, xmlmngr.ValStr("name")))
                    End If
                Loop
            End If
        Else
            Throw new  System.Exception("Server returned invalid xml")
        End If
        Return grpdel.Values.ToArray

    End Function

    ''' <summary>
    ''' Fetches the members for one atid and returns two encodings through ByRef strings: a comma
    ''' list of auids and a run of auid#name## entries. Each name's "#" is replaced by the literal
    ''' "&amp;$35;" after conversion, so a raw "#" only appears as a separator. Example: members 12
    ''' "A#B" and 40 "C" give "12,40" and "12#A&amp;$35;B##40#C##", if EntityConverter leaves those
    ''' names unchanged.
    ''' </summary>
    Public Sub GetAssLstFromAtId(ByVal atId As Long, ByRef outIdLst As String, ByRef outIdNmeLst As String)
        Dim assArr() As Ass = GetAssFromAtId(New Long() {atId})
        Dim idlstsb As New StringBuilder
        Dim idNmelst As New StringBuilder
        For Each a As Ass In assArr
            idNmelst.Append(a.AuId.ToString & "#" & EntityConverter.Convert(a.Name).Replace("#", "&$35;") & "##")
            idlstsb.Append("," & a.AuId.ToString)
        Next
        ' Each id is prefixed with a comma, so Trim removes the leading one. With no members, both
        ' outputs are empty strings.
        outIdLst = idlstsb.ToString.Trim(","c)
        outIdNmeLst = idNmelst.ToString
    End Sub


    ''' <summary>
    ''' Searches with an empty expression and action 2, which sends the ids as atidlst. Invalid XML
    ''' or a missing AssUni table returns an empty array instead of throwing.
    ''' </summary>
    Private Function GetAssFromAtId(ByVal atIds As Long()) As Ass()
        Dim xmlmngr As New Manager(SvrSearch("", atIds, 2))
        Dim existingAssList As New List(Of Ass)
        If xmlmngr.IsValid Then
            If xmlmngr.SetTable("AssUni") Then
                Do While xmlmngr.Next
                    existingAssList.Add(New Ass(Me, xmlmngr.ValNum("auid"), xmlmngr.ValStr("name")))
                Loop
            End If
        End If
        Return existingAssList.ToArray()
    End Function


    ''' <summary>
    ''' Collapses the members of several atids into one entry per auid. When an auid appears again,
    ''' the first name is kept.
    ''' </summary>
    Public Function GetAssFromAtIds(ByVal atIds As Long()) As Dictionary(Of Long, String)
        Dim retAssList As New Dictionary (Of Long, String)
        For Each a As Ass in GetAssFromAtId(atIds)
            If Not retAssList.ContainsKey (a.AuId) Then
                retAssList.Add(a.AuId, a.Name)
            End If
        Next
        Return retAssList
    End Function

    ''' <summary>
    ''' Wraps the single atid in an array so both overloads share CreateSearchXml.
    ''' </summary>
    Private Function SvrSearch(ByVal srchExp As String, ByVal atId As Long, ByVal action As Integer) As String
        Return SvrSearch (srchExp, New Long(){atId}, action)
    End Function
    ''' <summary>
    ''' Builds the action 5 request. Both flags default to True, and GetAll also passes True for
    ''' both.
    ''' </summary>
    Private Function GetGroupsXMLFromServer(Optional ByVal withStatic as Boolean=True, Optional ByVal withUni as Boolean=True) As String
        Dim inxml As String = CreateGetGroupsXML(withStatic, withUni)
        Dim outxml As String = ""
        SimpleInterface.ExecuteProcess(ServerObject.Type.UserAss, inxml, outxml, 0, False, False)
        GetGroupsXMLFromServer = outxml
    End Function


    ''' <summary>
    ''' Search requests go to the SipServerClassification server object, while the group methods use
    ''' UserAss.
    ''' </summary>
    Private Function SvrSearch(ByVal srchExp As String, ByVal atIds As Long(), ByVal action As Integer) As String
        Dim inxml As String = CreateSearchXml(srchExp, atIds, action)
        Dim outxml As String = ""
        SimpleInterface.ExecuteProcess(ServerObject.Type.SipServerClassification, inxml, outxml, 0, False, False)
        SvrSearch = outxml
    End Function

    Private Function CreateGetGroupsXML(ByVal withstatic As Boolean ,ByVal withUni as Boolean) As String
        Dim xmlmngr As New Common.Data.XML.Manager()
        xmlmngr.AddTable("info")
        xmlmngr.AddNew()
        xmlmngr.ValNum("action") = 5
        xmlmngr.ValNum("usrid") = m_userId
        xmlmngr.ValBool("withStatic") = withstatic
        xmlmngr.ValBool("withUni") = withUni
        Return xmlmngr.Source
    End Function

    ''' <summary>
    ''' With action 1, only the first id is sent, as a numeric atid; an empty array throws
    ''' IndexOutOfRangeException. Any other action joins all ids into atidlst. Example: {5, 7}
    ''' builds "5,7," and Trim leaves "5,7".
    ''' </summary>
    Private Function CreateSearchXml(ByVal srchExp As String, ByVal atIds As Long(), ByVal action As Integer) As String
        Dim xmlmngr As New Common.Data.XML.Manager()
        xmlmngr.AddTable("info")
        xmlmngr.AddNew()
        xmlmngr.ValNum("action") = action
        xmlmngr.ValStr("srchexp") = srchExp
        xmlmngr.ValNum("useA") = 1
        If action = 1 then
            xmlmngr.ValNum("atid") = atIds(0)
        Else
            Dim atidlst As String = ""
            for each AtId As Long in atIds
                 atidlst &= AtId.ToString & ","
            Next
            xmlmngr.ValStr("atidlst") =  atidlst.Trim(","c)
        End If
        Return xmlmngr.Source
    End Function

    ''' <summary>
    ''' Reads autoassgrps rows (atid, assa, cnt) into terms with result count 0. A missing table or
    ''' invalid XML throws.
    ''' </summary>
    Private Function ParseSipStdGroups(ByVal inXml As String) As SipStdTerm()
        Dim xmlmngr As New Common.Data.XML.Manager(inXml)
        ParseSipStdGroups = Nothing
        If (xmlmngr.IsValid) Then
            Dim sipterms As New List(Of SipStdTerm)

            If (Not xmlmngr.SetTable("autoassgrps")) Then Throw New System.Exception("Server returned invalid xml")
            Do While (xmlmngr.Next)
                Dim atid As Long = xmlmngr.ValNum("atid")
                Dim name As String = xmlmngr.ValStr("assa")
                ' CType narrows the value to Integer and throws OverflowException when it is out
                ' of that range.
                Dim cnt As Integer =CType(xmlmngr.ValNum("cnt"), Integer)
                sipterms.Add(new SipStdTerm(me, atid, name, cnt, 0))
            Loop
            ParseSipStdGroups = sipterms.ToArray
        Else
            Throw New System.Exception("Server returned invalid xml")
        End If

    End Function

    ''' <summary>
    ''' Action 14. One reply carries both the groups and their members, which ParseGroupsAndAss
    ''' combines.
    ''' </summary>
    Public Function GetGroupsAndAss() As GroupAndAss()
        Dim indata As String = GetGetGroupsAndAuidXML()
        Dim outdata As String = ""
        SimpleInterface.ExecuteProcess(ServerObject.Type.UserAss, indata, outdata, 0, False, False)
        Return ParseGroupsAndAss(outdata)
    End Function

    Private Function GetGetGroupsAndAuidXML() As String
        Dim xmlmngr As New Common.Data.XML.Manager()
        xmlmngr.AddTable("info")
        xmlmngr.AddNew()
        xmlmngr.ValNum("action") = 14
        xmlmngr.ValNum("usrid") = m_userId
        Return xmlmngr.Source
    End Function

    ''' <summary>
    ''' Works in two passes. Groups rows create GroupAndAss items indexed by id; then assa rows
    ''' attach an Ass to the item with the matching agid. Both tables are required. Member rows for
    ''' unknown agids are dropped, and a repeated group id throws from Dictionary.Add. The result
    ''' keeps reply order because it comes from the list, not the dictionary.
    ''' </summary>
    Private Function ParseGroupsAndAss(ByVal inXml As String) As GroupAndAss()
        Dim xmlmngr As New Common.Data.XML.Manager(inXml)
        ParseGroupsAndAss = Nothing
        If (xmlmngr.IsValid) Then
            Dim groups As New List(Of GroupAndAss)

            If (Not xmlmngr.SetTable("groups")) Then Throw New System.Exception("Server returned invalid xml")
            Dim grplst as New Dictionary(Of Long, GroupAndAss)
            Do While (xmlmngr.Next)
                Dim pms As Boolean = False
                Dim id As Long = xmlmngr.ValNum("id")
                Dim name As String  = xmlmngr.ValStr("name")

                ' This reply uses the column pms, whereas ParseAssGroups reads permission. Only 1
                ' means public.
                If xmlmngr.ValNum("pms") = 1 Then
                    pms = True
                End If
                Dim itm = new GroupAndAss
                itm.grp = new UserAssGroup(id, pms, name, me)
                groups.Add(itm)
                grplst.Add(id, itm)
            Loop

            If (Not xmlmngr.SetTable("assa")) Then Throw New System.Exception("Server returned invalid xml")

            Do While (xmlmngr.Next)
                Dim agid As Long  = xmlmngr.ValNum("agid")
                Dim auid as Long = xmlmngr.ValNum("auid")
                Dim assa AS String = xmlmngr.ValStr("assa")
                If grplst.ContainsKey (agid) Then
                    grplst(agid).ass.Add(new Ass(me, auid,assa))
                End If
            Loop


            ParseGroupsAndAss = groups.ToArray
        Else
            Throw New System.Exception("Server returned invalid xml")
        End If
    End Function




    ''' <summary>
    ''' Action 15. Returns groups without members, parsed by ParseGroups2.
    ''' </summary>
    Public Function GetGroups() As UserAssGroup()
        Dim indata As String = GetGetGroupsXML()
        Dim outdata As String = ""
        SimpleInterface.ExecuteProcess(ServerObject.Type.UserAss, indata, outdata, 0, False, False)
        Return ParseGroups2(outdata)
    End Function
    Private Function GetGetGroupsXML() As String
        Dim xmlmngr As New Common.Data.XML.Manager()
        xmlmngr.AddTable("info")
        xmlmngr.AddNew()
        xmlmngr.ValNum("action") = 15
        xmlmngr.ValNum("usrid") = m_userId
        Return xmlmngr.Source
    End Function

    ''' <summary>
    ''' Same group parsing as ParseGroupsAndAss without the member table. Here the invalid-XML
    ''' message includes the reply text.
    ''' </summary>
    Private Function ParseGroups2(ByVal inXml As String) As UserAssGroup()
        Dim xmlmngr As New Common.Data.XML.Manager(inXml)
        If (xmlmngr.IsValid) Then
            Dim groups As New List(Of UserAssGroup)

            If (Not xmlmngr.SetTable("groups")) Then Throw New System.Exception("Server returned invalid xml")
            Dim grplst as New Dictionary(Of Long, GroupAndAss)
            Do While (xmlmngr.Next)
                Dim pms As Boolean = False
                Dim id As Long = xmlmngr.ValNum("id")
                Dim name As String  = xmlmngr.ValStr("name")

                If xmlmngr.ValNum("pms") = 1 Then
                    pms = True
                End If
                groups.Add(new UserAssGroup(id, pms, name, me))
            Loop
            ParseGroups2 = groups.ToArray
        Else
            Throw New System.Exception("Server returned invalid xml " & inXml)
        End If
    End Function

    ''' <summary>
    ''' The only method here that catches. Any failure in the request or parsing shows a message box
    ''' with the exception text and returns Nothing, so callers must test for Nothing.
    ''' </summary>
    Public Function GetResultTerms3(ByVal resultid As Long) As SipStdTerm()
        Dim indata As String = GetGetResultTerms3XML(resultid)
        Dim outdata As String = ""
        Try
            SimpleInterface.ExecuteProcess(ServerObject.Type.UserAss, indata, outdata, 0, False, False)
            GetResultTerms3 = ParseSipStdAndRel(outdata)
        Catch ex As Exception
            MsgBox (ex.Message, MsgBoxStyle.Information)
            GetResultTerms3 = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Action 16, with resultid sent as svrtabid.
    ''' </summary>
    Private Function GetGetResultTerms3XML(ByVal resultid As Long) As String
        Dim xmlmngr As New Common.Data.XML.Manager
        xmlmngr.AddTable("info")
        xmlmngr.AddNew()
        xmlmngr.ValNum("action") = 16
        xmlmngr.ValNum("usrid") = m_userId
        xmlmngr.ValNum("svrtabid") = resultid
        Return xmlmngr.Source
    End Function

    ''' <summary>
    ''' Terms rows become SipStdTerm objects with cnt, rcnt and a 1-based Rank in reply order.
    ''' Relations rows then add agid values to the matching term. Example: three term rows get ranks
    ''' 1, 2 and 3, and a relations row naming the second term's atid with agid 8 adds 8 to that
    ''' term.
    ''' </summary>
    Private Function ParseSipStdAndRel(ByVal inXml As String) As SipStdTerm()
        Dim xmlmngr As New Common.Data.XML.Manager(inXml)
        If xmlmngr.IsValid Then
            If Not xmlmngr.SetTable("Terms") Then Throw New System.Exception("Server returned invalid xml")
            Dim termlist As New List(Of SipStdTerm)
            Dim termdict as New Dictionary(Of Integer, SipStdTerm)
            Dim rank as Integer= 1
            Do While xmlmngr.Next
                Dim atid As Long = xmlmngr.ValNum("atid")
                Dim name As String = xmlmngr.ValStr("name")
                Dim cnt As Integer = CType (xmlmngr.ValNum("cnt"), Integer)
                Dim rcnt As Integer = CType (xmlmngr.ValNum("rcnt"), Integer)
                Dim t = new SipStdTerm(me,atid, name, cnt , rcnt)
                t.Rank = rank
                termlist.Add (t)
                ' Keys are CInt(atid), so an atid beyond Integer range throws OverflowException,
                ' and a repeated atid throws ArgumentException.
                termdict.Add(CInt (atid), t)
                rank += 1
            Loop

            If Not xmlmngr.SetTable("relations") Then Throw New System.Exception("Server returned invalid xml")
            Do While xmlmngr.Next
                Dim atid As Long = xmlmngr.ValNum("atid")
                ' agid is converted to String and back with CInt before AddRel. Relation rows for
                ' atids not in termdict are skipped.
                Dim agid As String = CStr (xmlmngr.ValNum("agid"))
                If termdict.ContainsKey (CInt (atid)) Then
                    termdict(CInt (atid)).AddRel(CInt (agid))
                End If
            Loop
            ParseSipStdAndRel = termlist.ToArray
        Else
            Throw New System.Exception ("Server returned: " & inXml)
        End If
    End Function


    ''' <summary>
    ''' Action 17 for one atid. Returns members with their agid relations; SipStdTerm.GetAss calls
    ''' it.
    ''' </summary>
    Public Function GetAssAndRelFromAtId(ByVal atid As Integer) As Ass()
        Dim indata As String = GetGetAssRFromAtIdXML(atid)
        Dim outdata As String = ""
        SimpleInterface.ExecuteProcess(ServerObject.Type.UserAss, indata, outdata, 0, False, False)
        Return ParseAssAndRel(outdata)
    End Function


    Private Function GetGetAssRFromAtIdXML(ByVal atid As Integer) As String
        Dim xmlmngr As New Common.Data.XML.Manager
        xmlmngr.AddTable("info")
        xmlmngr.AddNew()
        xmlmngr.ValNum("action") = 17
        xmlmngr.ValNum("usrid") = m_userId
        xmlmngr.ValNum("atid") = atid
        Return xmlmngr.Source
    End Function


    ''' <summary>
    ''' Mirror of ParseSipStdAndRel for members: Ass rows keyed by CInt(auid), then relations rows
    ''' add agid values. Both tables are required, a repeated auid throws from Dictionary.Add, and
    ''' the array keeps reply order.
    ''' </summary>
    Private Function ParseAssAndRel(ByVal inXml As String) As Ass()
        Dim xmlmngr As New Common.Data.XML.Manager(inXml)
        If xmlmngr.IsValid Then
            If Not xmlmngr.SetTable("Ass") Then Throw New System.Exception("Server returned invalid xml")
            Dim asslist As New List(Of Ass)
            Dim assdict as New Dictionary(Of Integer, Ass)
            Do While xmlmngr.Next
                Dim auid As Long = xmlmngr.ValNum("auid")
                Dim assa As string = CType (xmlmngr.ValStr("assa"), string)
                Dim t = new Ass(me,auid, assa)
                asslist.Add (t)
                assdict.Add(CInt (auid), t)
            Loop

            If Not xmlmngr.SetTable("relations") Then Throw New System.Exception("Server returned invalid xml")
            Do While xmlmngr.Next
                Dim auid As Long = xmlmngr.ValNum("auid")
                Dim agid As String = CStr (xmlmngr.ValNum("agid"))
                If assdict.ContainsKey (CInt (auid)) Then
                    assdict(CInt (auid)).AddRel(CInt (agid))
                End If
            Loop
            ParseAssAndRel = asslist.ToArray
        Else
            Throw New System.Exception ("Server returned invalid xml")
        End If
    End Function

    ''' <summary>
    ''' Action 18. Removes members by auid and expects REMOVED; on invalid XML the reply text
    ''' becomes the exception message.
    ''' </summary>
    Public Sub RemoveAuidsFromGrp(ByVal agid As Long, ByVal auidList As List(Of Long))
        Dim indata As String = GetRemoveAuidsFromGrp(agid, auidList)
        Dim outdata As String = ""
        SimpleInterface.ExecuteProcess(ServerObject.Type.UserAss, indata, outdata, 0, False, False)
        Dim xmlmngr As New Manager(outdata)
        If (xmlmngr.IsValid) Then
            xmlmngr.SetTable("status")
            CheckStatus(xmlmngr, "REMOVED")
        Else
            Throw New System.Exception(outdata)
        End If
    End Sub

    ''' <summary>
    ''' agid goes as a number in the info row, and each auid becomes its own ass row.
    ''' </summary>
    Private Function GetRemoveAuidsFromGrp(ByVal agid As Long, ByVal auidList As List(Of Long)) As String
        Dim xmlmngr As New Common.Data.XML.Manager
        xmlmngr.AddTable("info")
        xmlmngr.AddNew()
        xmlmngr.ValNum("action") = 18
        xmlmngr.ValNum("usrid") = m_userId
        xmlmngr.ValNum("agid") = agid
        xmlmngr.AddTable("ass")
        For Each auid As Long In auidList
            xmlmngr.AddNew
            xmlmngr.ValNum("auid") = auid
        Next
        Return xmlmngr.Source
    End Function

    ''' <summary>
    ''' Action 19 with the search text. The reply has the same groups and assa tables as
    ''' GetGroupsAndAss and goes through the same parser.
    ''' </summary>
    Public Function SearchGroups(ByVal searchExpr As String) As GroupAndAss()
        Dim indata As String = GetSearchGroupsXML(searchExpr)
        Dim outdata As String = ""
        SimpleInterface.ExecuteProcess(ServerObject.Type.UserAss, indata, outdata, 0, False, False)
        Return ParseGroupsAndAss(outdata)
    End Function
    Private Function GetSearchGroupsXML(ByVal searchExpr As String) As String
        Dim xmlmngr As New Common.Data.XML.Manager
        xmlmngr.AddTable("info")
        xmlmngr.AddNew()
        xmlmngr.ValNum("action") = 19
        xmlmngr.ValNum("usrid") = m_userId
        xmlmngr.ValStr("search") = searchExpr
        Return xmlmngr.Source
    End Function

End Class
