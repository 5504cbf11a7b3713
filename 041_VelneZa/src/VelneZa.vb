' Wraps several server exchanges. Each builds its request as XML tables with
' Common.Data.XML.Manager, sends it through SimpleInterface and parses the XML reply back into
' objects. SearchHistoryManager fetches a user's sessions and their entries in one request and
' then picks a default session. ServerLogin sends credentials and maps the reply onto a User,
' showing a dialog when the call fails. SipNetworkGroup builds groups with their member ids, and
' SipUploadMember sends lists of member ids and reads back a server table id.
Imports System.Windows.Forms
Imports IxsaLix.Types
Imports Common.Data.XML
Imports Common.Diagnostics

''' <summary>
''' Load must run before DefaultSession or GetSessions return anything, because m_sessions starts
''' empty and is filled only by LoadSessionList.
''' </summary>
Public Class SearchHistoryManager
    Protected m_userId As Integer

    ''' <summary>
    ''' Items are added only by the entry parser through AddItem. GetItems returns a new list, so
    ''' adding to or removing from it leaves the session's own list unchanged.
    ''' </summary>
    Public Class Session
        Public Property ID As Long
        Public Property Name As String
        Public Property IsDefault As Boolean
        Private m_Items As New List(Of SearchHistoryItem)

        Sub AddItem(ByVal item As SearchHistoryItem)
            m_Items.Add(item)
        End Sub
        Function GetItems() As List(Of SearchHistoryItem)
            Return New List(Of SearchHistoryItem)(m_Items)
        End Function

    End Class

    Public Class SearchHistoryItem
        ''' <summary>
        ''' Values run from 1 to 8 and are cast straight from the numeric type in the entry XML. A
        ''' number outside that range still casts, and GetName shows it as Unknown Search Type.
        ''' </summary>
        Public Enum SearchQueryType
            patNo = 1
            cSearch
            resultSet
            citation
            download
            resultSetComp
            upload
            cleverSearch
        End Enum

        Public Property ID As Long
        Public Property CondXML As String
        Public Property Type As SearchQueryType
        Public Property Identifier As String
        Public Property Name As String
        Public Property Time As DateTime

        ''' <summary>
        ''' When the server reports a document count of zero, MemCnt holds resultcount instead and
        ''' FamCnt stays 0.
        ''' </summary>
        Public Property DocCnt As Integer
        Public Property MemCnt As Integer
        Public Property FamCnt As Integer

        Public Property Details As String
        ''' <summary>
        ''' Assigned twice while parsing: first from the inner entry XML, then overwritten by the
        ''' outer SHEntries row's value.
        ''' </summary>
        Public Property svrtabid As String

    End Class

    Sub New(ByVal userid As Integer)
        m_userId = userid

    End Sub

    Public Property DefaultSession As Session
    ''' <summary>
    ''' Reloads from the server and then takes the first session flagged as default. That flag is
    ''' set for the temporary "Active Session".
    ''' </summary>
    Sub Load()
        LoadSessionList()
        ' Clearing only when sessions exist means that an empty reply leaves the previous
        ' DefaultSession in place.
        If m_sessions.Count > 0 Then DefaultSession = Nothing
        For Each s In m_sessions
            If s.IsDefault Then
                DefaultSession = s
                Exit For
            End If
        Next
        ' If no session is flagged, the first one is promoted. For example, with non-temp sessions
        ' [A, B], A becomes the default and its IsDefault is set to True locally, with no server
        ' call.
        If DefaultSession Is Nothing And m_sessions.Count > 0 Then
            DefaultSession = m_sessions(0)
            DefaultSession.IsDefault = True
        End If
    End Sub
    ''' <summary>
    ''' Reads the SHEntries table from the same reply that held SHIndex and attaches each row to the
    ''' session whose ID equals its shid.
    ''' </summary>
    Private Sub ParseEntryList(ByVal x As Common.Data.XML.Manager, ByVal sessions As List(Of Session))
        If x.SetTable("SHEntries") Then
            While Not x.EOF
                Dim shid As Long = x.ValNum("shid")
                Dim session As Session = Nothing
                For Each s In sessions
                    If s.ID = shid Then
                        session = s
                        Exit For
                    End If
                Next
                ' Rows whose shid matches no session are dropped. MoveNext must come before
                ' Continue, or the loop would reread the same row forever.
                If session Is Nothing Then
                    x.MoveNext()
                    Continue While
                End If

                Dim si As New SearchHistoryItem
                si.ID = x.ValNum("id")
                Dim cond As String = x.ValStr("cond")
                ' The cond field is itself an XML document, and its first shEntry row supplies the
                ' type, counts and details. If that table is missing or empty, the item keeps
                ' default type and name but still receives CondXML, svrtabid and Time.
                Dim y As New Common.Data.XML.Manager(cond)
                If y.SetTable("shEntry") AndAlso Not y.EOF Then
                    ' For example, an idx of 3 gives the Identifier "R3".
                    si.Identifier = "R" & y.ValStr("idx")
                    si.Type = CType(y.ValNum("type"), SearchHistoryItem.SearchQueryType)
                    si.Name = GetName(si.Type)
                    si.svrtabid = y.ValNum("svrtabid")
                    si.DocCnt = CType(y.ValNum("doccount"), Integer)
                    ' For example, doccount 0 with resultcount 42 gives MemCnt 42 and FamCnt 0. A
                    ' nonzero doccount uses memcount and famcount instead.
                    If si.DocCnt = 0 Then
                        si.MemCnt = CType(y.ValNum("resultcount"), Integer)
                    Else
                        si.MemCnt = CType(y.ValNum("memcount"), Integer)
                        si.FamCnt = CType(y.ValNum("famcount"), Integer)
                    End If
                    si.Details = y.ValStr("subtext")
                    y.MoveNext()
                End If
                si.CondXML = cond
                si.svrtabid = x.ValStr("svrtabid")
                si.Time = x.ValDate("crtime")
                session.AddItem(si)
                x.MoveNext()
            End While
        End If
    End Sub
    ''' <summary>
    ''' A row with isTemp set becomes the default "Active Session", and other rows take their stored
    ''' name. The same reader then goes to ParseEntryList, so entries are attached before the list
    ''' is returned.
    ''' </summary>
    Private Function ParseSessionList(ByVal x As Common.Data.XML.Manager) As List(Of Session)
        Dim sessions As New List(Of Session)

        If x.SetTable("SHIndex") Then
            While Not x.EOF
                Dim s As New Session
                s.ID = x.ValNum("shid")
                If x.ValBool("isTemp") Then
                    s.Name = "Active Session"
                    s.IsDefault = True
                Else
                    s.Name = x.ValStr("Name")
                    s.IsDefault = False
                End If
                sessions.Add(s)
                x.MoveNext()
            End While
        End If
        ParseEntryList(x, sessions)
        Return sessions
    End Function
    ''' <summary>
    ''' Replaced as a whole by LoadSessionList. GetSessions hands out a copy of it.
    ''' </summary>
    Private m_sessions As New List(Of Session)

    ''' <summary>
    ''' Sends one info row holding the user id and action 1 to the search history service. An
    ''' invalid reply throws with the raw reply text before m_sessions is assigned, so the previous
    ''' sessions stay in place.
    ''' </summary>
    Public Sub LoadSessionList()
        Dim xOut As New Common.Data.XML.Manager
        xOut.AddTable("info")
        xOut.AddField("usrId")
        xOut.AddField("action")
        xOut.AddNew()
        xOut.ValNum("usrId") = m_userId
        xOut.ValNum("action") = 1
        Dim xIn As String = ""
        SimpleInterface.ExecuteProcess(ServerObject.Type.SBOSearchHistory, xOut.Source, xIn)
        Dim x As New Common.Data.XML.Manager(xIn)
        If Not x.IsValid Then
            Throw New Exception("GetSessionList Failed: " & xIn)
        End If
        m_sessions = ParseSessionList(x)

    End Sub
    Public Function GetSessions() As List(Of Session)
        Return New List(Of Session)(m_sessions)
    End Function
    Private Function GetName(ByVal t As SearchHistoryItem.SearchQueryType) As String
        If t = SearchHistoryItem.SearchQueryType.patNo Then
            Return "Patent number Search"
        ElseIf t = SearchHistoryItem.SearchQueryType.cSearch Then
            Return ("Search")
        ElseIf t = SearchHistoryItem.SearchQueryType.resultSet Then
            Return ("Resultset")
        ElseIf t = SearchHistoryItem.SearchQueryType.citation Then
            Return ("Citation")
        ElseIf t = SearchHistoryItem.SearchQueryType.download Then
            Return ("Download")
        ElseIf t = SearchHistoryItem.SearchQueryType.resultSetComp Then
            Return ("Resultset comparison")
        ElseIf t = SearchHistoryItem.SearchQueryType.upload Then
            Return ("Upload")
        ElseIf t = SearchHistoryItem.SearchQueryType.cleverSearch Then
            Return "CleverSearch"
        Else
            Return ("Unknown Search Type")
        End If
    End Function
End Class

Public Class ServerLogin
    ''' <summary>
    ''' Overload with no owner window; the reply XML is discarded.
    ''' </summary>
    Public Shared Function GetUserInfo(ByVal inName As String, ByVal inPw As String, ByVal ver As Integer) As IxsaLix.Types.User
        Return GetUserInfo(inName, inPw, Nothing, ver, "")
    End Function


    ''' <summary>
    ''' A failed call or an unparseable reply shows the reply text in a dialog, owned by parForm
    ''' when one is given, and returns the User without its result fields filled. outXml is set only
    ''' when the reply parses.
    ''' </summary>
    Public Shared Function GetUserInfo(ByVal inName As String, ByVal inPw As String, ByVal parForm As IWin32Window, ByVal ver As Integer, ByRef outXml As String) As IxsaLix.Types.User
        Dim xSendText As String = CreateLoginXML(inName, inPw, ver)
        Dim xRecText As String = ""
        Dim xUsr As New IxsaLix.Types.User
        Dim outRes As Long = 0
        Dim res As Boolean = False
        ' outRes is checked before res, so a nonzero server code throws even when the call reports
        ' success.
        res = SimpleInterface.ExecuteProcess(ServerObject.Type.SBOPortableLogin, xSendText, xRecText, outRes)
        If outRes <> 0 Then
            Throw New Exception(xRecText)
        End If
        If res Then
            Dim xManagerObject As New Common.Data.XML.Manager(xRecText)
            ' Id 0 remains when the reply is valid but has no result table.
            xUsr.Id = 0
            If xManagerObject.IsValid Then
                outXml = xRecText
                If xManagerObject.SetTable("result") Then
                    xUsr.PW = inPw
                    xUsr.Name = inName
                    xUsr.Id = xManagerObject.ValNum("usrid")
                    xUsr.TreeId = CInt(xManagerObject.ValNum("treeid"))
                    xUsr.PreName = xManagerObject.ValStr("prename")
                    xUsr.SurName = xManagerObject.ValStr("name")
                    xUsr.Email = xManagerObject.ValStr("email")
                    xUsr.License = CInt(xManagerObject.ValNum("inavtype"))
                    xUsr.IsSuperAdmin = (xManagerObject.ValNum("isSuperAdm") <> 0)
                    xUsr.DownloadValid = xManagerObject.ValDate("dwnldvalid")
                    xUsr.SearchValid = xManagerObject.ValDate("srchvalid")
                    xUsr.LSValid = xManagerObject.ValDate("lsvalid")
                    xUsr.DownloadActive = xManagerObject.ValBool("dwnld")
                    xUsr.SearchActive = xManagerObject.ValBool("srch")
                    xUsr.LSActive = xManagerObject.ValBool("lsdwnld")
                    xUsr.PubKeyUserServer = xManagerObject.ValStr("pubKey")
                    ' The plus service counts as active if either transaction flag is set;
                    ' otherwise the property keeps its default.
                    If xManagerObject.ValBool("ONDEMANDTRANSACTIVE") Or xManagerObject.ValBool("LIGHTHOUSETRANSACTIVE") Then
                        xUsr.IsPlusServiceActive = True
                    End If
                End If
            Else
                Dim xDialogBox As New Common.Forms.DialogBox
                If parForm IsNot Nothing Then
                    xDialogBox.OwnerForm = parForm
                End If
                xDialogBox.ShowOk(xRecText, "SIP")
            End If
        Else
            Dim xDialogBox As New Common.Forms.DialogBox
            If parForm IsNot Nothing Then
                xDialogBox.OwnerForm = parForm
            End If
            xDialogBox.ShowOk(xRecText, "SIP")
        End If
        Return xUsr
    End Function

    ''' <summary>
    ''' Builds a single info row. progType is always 1, getaddinfo is always True, and osLanguage is
    ''' the two-letter code of the installed UI culture, for example "de".
    ''' </summary>
    Private Shared Function CreateLoginXML(ByVal inName As String, ByVal inPw As String, ByVal ver As Integer) As String
        Dim xManagerObject As New Common.Data.XML.Manager
        xManagerObject.AddTable("info")
        xManagerObject.AddField("usrnme")
        xManagerObject.AddField("pw")
        xManagerObject.AddField("inavvsn")
        xManagerObject.AddField("progType")
        xManagerObject.AddField("progTypeName")
        xManagerObject.AddField("getaddinfo")
        xManagerObject.AddField("osLanguage")
        xManagerObject.AddNew()
        xManagerObject.ValStr("usrnme") = inName
        xManagerObject.ValStr("pw") = inPw
        xManagerObject.ValNum("inavvsn") = ver
        xManagerObject.ValNum("progType") = 1
        xManagerObject.ValStr("progTypeName") = "INavPortable"
        xManagerObject.ValBool("getaddinfo") = True
        xManagerObject.ValStr("osLanguage") = Globalization.CultureInfo.InstalledUICulture.TwoLetterISOLanguageName
        Return xManagerObject.Source
    End Function
End Class
Public Class SipNetworkGroup
    ''' <summary>
    ''' Requests admin info for the user and turns the reply into groups keyed by group id.
    ''' </summary>
    Public Function GetGroupList(ByVal usrId As Long) As NetworkGroupList
        Dim xOutString As String = SimpleInterface.GetServerResponse(ServerObject.Type.InGetAdminInfo, CreateReqXML(usrId))
        Return CreateNetworkGroupFromXML(xOutString)
    End Function

    ''' <summary>
    ''' First reads inusrgrp rows into groups, then reads inUsrGrpRel rows to add members. A
    ''' relation row for an unknown group, or for a user already in that group, is skipped. An
    ''' invalid reply yields an empty list.
    ''' </summary>
    Private Function CreateNetworkGroupFromXML(ByVal xml As String) As NetworkGroupList
        Dim groupList As New NetworkGroupList
        Dim xmlManager As New Common.Data.XML.Manager(xml)
        If xmlManager.IsValid Then
            If xmlManager.SetTable("inusrgrp") Then
                While Not xmlManager.EOF
                    ' Dictionary.Add throws if the reply repeats a usrGrpId.
                    groupList.Add(xmlManager.ValNum("usrGrpId"), New NetworkGroup(xmlManager.ValNum("usrGrpId"), xmlManager.ValStr("grpTerm")))
                    xmlManager.MoveNext()
                End While
            End If
            If xmlManager.SetTable("inUsrGrpRel") Then
                While Not xmlManager.EOF
                    Dim id As Long
                    id = xmlManager.ValNum("usrGrpId")
                    If groupList.ContainsKey(id) Then
                        If Not groupList.Item(id).UserList.ContainsKey(xmlManager.ValNum("usrId")) Then
                            ' Members are created with only their id and an empty name.
                            groupList.Item(id).UserList.Add(xmlManager.ValNum("usrId"), New IxsaLix.Types.User(xmlManager.ValNum("usrId"), ""))
                        End If
                    End If
                    xmlManager.MoveNext()
                End While
            End If
        End If
        Return groupList
    End Function

    Private Function CreateReqXML(ByVal usrId As Long) As String
        Dim xmlManager As New Common.Data.XML.Manager()
        xmlManager.AddTable("info")
        xmlManager.AddField("usrid")
        xmlManager.AddNew()
        xmlManager.ValNum("usrid") = usrId
        Return xmlManager.Source
    End Function
End Class
Public Class NetworkGroupList
    Inherits Dictionary(Of Long, NetworkGroup)
End Class
''' <summary>
''' Both constructors start with an empty UserList, so a new group can take members at once.
''' </summary>
Public Class NetworkGroup
    Public Id As Long
    Public Name As String
    Public UserList As Dictionary(Of Long, IxsaLix.Types.User)
    Public Sub New()
        Id = 0
        Name = ""
        UserList = New Dictionary(Of Long, IxsaLix.Types.User)
    End Sub

    Public Sub New(ByVal inId As Long, ByVal inName As String)
        Id = 0
        Name = ""
        UserList = New Dictionary(Of Long, IxsaLix.Types.User)
        Id = inId
        Name = inName
    End Sub
End Class

Public Class SipUploadMember
    Private Sub New()
        ' No instance, only statics

    End Sub
    ''' <summary>
    ''' Uploads without tab content and reads back only the server table id and max. If the call
    ''' fails, the empty reply yields the placeholder result.
    ''' </summary>
    Public Shared Function GetServerTab(usrId As Long, memIds As Long()) As SipResultSet
        Return GetSvrTabFromXML(UploadMemIds(usrId, memIds, False))
    End Function

    ''' <summary>
    ''' Returns the raw reply XML with tab content, or an empty string if the call fails.
    ''' </summary>
    Public Shared Function Upload(usrId As Long, memIds As Long()) As String
        Return UploadMemIds(usrId, memIds, True)
    End Function

    ''' <summary>
    ''' The request holds an info row (user id, static result flag, content flag) and a memlist
    ''' table with one mid row per id. An empty array sends an empty memlist.
    ''' </summary>
    Private Shared Function UploadMemIds(usrId As Long, memIds As Long(), loadContent As Boolean) As String
        Dim x As New Common.Data.XML.Manager
        Dim successful As Boolean
        Dim outXml As String = ""
        Dim outLong As Long = 0
        Dim totalHits As Long = -1
        x.AddTable("info")
        x.AddField("usrId")
        x.AddField("staticresult")
        x.AddField("gettabcontent")
        x.AddNew()
        x.ValNum("usrid") = usrId
        x.ValBool("staticresult") = True
        x.ValBool("gettabcontent") = loadContent
        x.AddTable("memlist")
        x.AddField("mid")
        For Each mem In memIds
            x.AddNew()
            x.ValNum("mid") = mem
        Next
        successful = SimpleInterface.ExecuteProcess(ServerObject.Type.SBOUploadPatents, x.Source, outXml, outLong)
        If successful Then
            Return outXml
        Else
            Return ""
        End If
    End Function

    Private Shared Function GetSvrTabFromXML(inXml As String) As SipResultSet
        Dim x As New Common.Data.XML.Manager(inXml)
        ' The placeholder is kept when the reply is invalid or has no info row.
        Dim res As SipResultSet = New SipResultSet(-99L, "<NotSet>", 0)
        If x.IsValid AndAlso x.SetTable("info") AndAlso Not x.EOF Then
            res = New SipResultSet(x.ValNum("svrtabid"), x.ValNum("max"))
        End If
        Return res
    End Function
End Class
