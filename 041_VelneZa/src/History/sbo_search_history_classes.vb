' Keeps a shared, lazily loaded cache of search-history sessions and their entries, and turns each
' user action into a request to the search-history server object. Manager builds a request with
' XML.Creator, sends it through SimpleInterface.ExecuteProcess, and passes the reply to
' XML.Parser, which builds Session objects and their Entry.Base children. The cache is one shared
' dictionary guarded by one lock. Several operations empty it, so the next read of ActiveSession
' or Sessions fetches the whole list again. Sessions must be parsed before entries, because each
' entry row is attached to its session by id.
Namespace History
Public Class Manager

    ''' <summary>
    ''' Cache of sessions keyed by server session id. Nothing or empty means it must be fetched
    ''' again, and that is how the Clear calls elsewhere in this class force a reload.
    ''' </summary>
    Private Shared _sessions As Dictionary(Of Long, Session)
    ''' <summary>
    ''' Taken around the fills, clears and scans of _sessions. Server calls that leave the cache
    ''' alone run outside it.
    ''' </summary>
    Private Shared _SessionLock As New Object

    ''' <summary>
    ''' Picks the session to treat as current: the first one flagged IsActive, else the first
    ''' flagged IsTemp, else the first in dictionary order, else Nothing. An empty cache is reloaded
    ''' first with the same request Sessions uses.
    ''' </summary>
    Public Shared ReadOnly Property ActiveSession() As Session
        Get
            SyncLock _SessionLock
                If _sessions Is Nothing OrElse _sessions.Count = 0 Then
                    Dim result As String = ""
                    ' The reply carries both the SHIndex session table and the SHEntries entry
                    ' table, which is why one Manager object feeds both parsers.
                    SimpleInterface.ExecuteProcess(ServerObject.Type.SearchHistory, XML.Creator.GetSessionList, result, 0, False, False)
                    Dim man As New Common.Data.XML.Manager(result)
                    ' Sessions must be parsed before entries, because ParseEntries looks up each
                    ' entry's session by id in this dictionary.
                    _sessions = XML.Parser.ParseSession(man)
                    XML.Parser.ParseEntries(_sessions, man)
                End If

            For Each sessionKeyValue In _sessions.Values
                If sessionKeyValue.IsActive Then
                    Return sessionKeyValue
                End If
            Next

            ' Fallback used when no session is flagged active.
            For Each sessionKeyValue In _sessions.Values
                If sessionKeyValue.IsTemp Then
                    Return sessionKeyValue
                End If
            Next

            ' If the reload returned no sessions, control falls through to Nothing.
            If _sessions.Any Then
                Return _sessions.Values(0)
            End If
            End SyncLock

            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns the live cached dictionary, not a copy, and reloads it first when it is empty. The
    ''' reference is handed out after the lock is released, so a later Clear by another method
    ''' empties the same object the caller holds.
    ''' </summary>
    Public Shared ReadOnly Property Sessions() As Dictionary(Of Long, Session)
        Get
            SyncLock _SessionLock
                If _sessions Is Nothing OrElse _sessions.Count = 0 Then
                    Dim result As String = ""
                    SimpleInterface.ExecuteProcess(ServerObject.Type.SearchHistory, XML.Creator.GetSessionList, result, 0, False, False)
                    Dim man As New Common.Data.XML.Manager(result)
                    _sessions = XML.Parser.ParseSession(man)
                    XML.Parser.ParseEntries(_sessions, man)
                End If
            End SyncLock

            Return _sessions
        End Get
    End Property

    ''' <summary>
    ''' Seeds the cache from the login reply without a server round trip. If the reply has no
    ''' SHIndex table, the existing cache is left as it is; otherwise it is replaced whole.
    ''' </summary>
    Public Shared Sub InitOnLogin(ByVal x As Common.Data.XML.Manager)
        If Not x.SetTable("SHIndex") Then Return
        SyncLock _SessionLock
            _sessions = XML.Parser.ParseSession(x)
            XML.Parser.ParseEntries(_sessions, x)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Asks the server to save the current session under name and returns a Session built from the
    ''' reply. It returns Nothing when the reply has no Session row or when any step throws; in the
    ''' second case the error is shown in a message box.
    ''' </summary>
    Public Shared Function SaveSessionAs(ByVal id As Long, ByVal name As String) As Session
        Try
            Dim result As String = ""
            SimpleInterface.ExecuteProcess(ServerObject.Type.SearchHistory, XML.Creator.SaveActiveSessionAs(name), result, 0, False, False)
            Dim newSession As Session = XML.Parser.ParseNewSession(name, result)
            If newSession Is Nothing Then Return Nothing
            SyncLock _SessionLock
            If _sessions Is Nothing Then _sessions = New Dictionary(Of Long, Session)
            Dim alreadyThere As Boolean = False
            ' Checks for the id first because Dictionary.Add throws when the key is already
            ' cached.
            For Each sessionKeyValue As KeyValuePair(Of Long, Session) In _sessions
                If sessionKeyValue.Key = newSession.Id Then
                    alreadyThere = True
                    Exit For
                End If
            Next
            If Not alreadyThere Then
                _sessions.Add(newSession.Id, newSession)
            End If
            ' Attaches any entries in the save reply, if it has an SHEntries table, to their
            ' sessions. The parser skips rows whose ids are already present in a session.
            XML.Parser.ParseEntries(_sessions, New Common.Data.XML.Manager(result))

            ' SBPRT-800 remove all Entries, they will be reloaded once requested
                ' Clearing drops the session just added as well, so the returned object is not the
                ' one a later read of Sessions will hold.
                _sessions.Clear()
            End SyncLock

            Return newSession

        Catch ex As Exception
            MsgBox("Error in function History.Manager.SaveSessionAs " & ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Has the server open the chosen session as the temporary one, then empties the cache so the
    ''' next read of ActiveSession or Sessions fetches the new state, flags included.
    ''' </summary>
    Public Shared Sub SetActiveSession(ByVal session As History.Session)
        Dim result As String = ""
        SimpleInterface.ExecuteProcess(ServerObject.Type.SearchHistory, XML.Creator.OpenSessionAsTemp(session), result, 0, False, False)
        ' SBPRT-800 remove all Entries, they will be reloaded once requested
        SyncLock _SessionLock
            _sessions.Clear()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Refuses a temporary session before contacting the server. Otherwise it deletes the session
    ''' on the server and drops it from the cache; removing an id that isn't cached does nothing.
    ''' </summary>
    Public Shared Sub DeleteSession(ByVal session As History.Session)
        Dim result As String = ""
        If session.IsTemp Then
            Throw New InvalidOperationException("You are not allowed to delete your active Session")
        End If
        SimpleInterface.ExecuteProcess(ServerObject.Type.SearchHistory, XML.Creator.DeleteSession(session), result, 0, False, False)
        SyncLock _SessionLock
            _sessions.Remove(session.Id)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Deletes the entries on the server by their server ids only. The cached Session.Entries
    ''' dictionaries are not touched here.
    ''' </summary>
    Public Shared Sub DeleteEntries(ByVal entries As List(Of History.Entry.Base))
        Dim result As String = ""
        SimpleInterface.ExecuteProcess(ServerObject.Type.SearchHistory, XML.Creator.DeleteEntries(entries), result, 0, False, False)
    End Sub

    ''' <summary>
    ''' d maps server entry id to entry. Its values are sent as the id list, and each returned row
    ''' is matched back to d by id and gets its Cond replaced, so the reply must only name ids
    ''' present in d.
    ''' </summary>
    Public Shared Sub RefreshEntries(ByVal d As Dictionary(Of Long, History.Entry.Base))
        Dim result As String = ""
        SimpleInterface.ExecuteProcess(ServerObject.Type.SearchHistory, XML.Creator.RefreshEntries(New List(Of History.Entry.Base)(d.Values)), result, 0, False, False)
        XML.Parser.ParseRefreshEntries_Portable(d, result)
    End Sub

    ''' <summary>
    ''' The server reply supplies the new entry's id and creation time. The condition and tooltip
    ''' are not read from the reply, so they are set here from the caller's arguments.
    ''' </summary>
    Public Shared Function AddEntry(ByVal cond As String, ByVal text As String, ByVal etyType As Entry.EntryType) As History.Entry.Base
        Dim result As String = ""
        SimpleInterface.ExecuteProcess(ServerObject.Type.SearchHistory, XML.Creator.AddEntry(cond), result, 0, False, False)
        Dim ent As History.Entry.Base = XML.Parser.ParseAddEntry_Portable(result, text, etyType)

        ent.Cond = cond
        ent.strTooltip_Portable = text

        Return ent
    End Function

    ''' <summary>
    ''' Returns the session that holds the given result-set id as the server reports it, or Nothing
    ''' when the reply has no SHIndex row. The session is built fresh, not taken from the cache, and
    ''' the Integer widens to the Long the request builder takes.
    ''' </summary>
    Public Shared Function GetSessionFromRstId(ByVal rstId As Integer) As History.Session
        Dim result As String = ""
        SimpleInterface.ExecuteProcess(ServerObject.Type.SearchHistory, XML.Creator.GetSessionFromRstId(rstId), result, 0, False, False)
        Return XML.Parser.ParseGetSessionFromRstId(result)
    End Function

End Class
    ''' <summary>
    ''' Client-side view of one search-history session: its identity, its flags and its entries
    ''' keyed by server entry id. Clear and Rename send the change to the server before updating
    ''' local state.
    ''' </summary>
    Public Class Session

        Private _id As Long
        Private _name As String
        Private _isTemp As Boolean
        Private _crTime As DateTime
        Private _isActive As Boolean
        ''' <summary>
        ''' Empty on construction; Parser.ParseEntries fills it.
        ''' </summary>
        Private _entries As Dictionary(Of Long, Entry.Base)

        Public Sub New(ByVal inId As Long, ByVal inName As String, _
                       ByVal inIsTemp As Boolean, ByVal inCrTime As DateTime, _
                       ByVal inIsActive As Boolean)
            _id = inId
            _name = inName
            _isTemp = inIsTemp
            _crTime = inCrTime
            _isActive = inIsActive
            _entries = New Dictionary(Of Long, Entry.Base)
        End Sub

        Public ReadOnly Property Id() As Long
            Get
                Id = _id
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Name = _name
            End Get
        End Property

        Public ReadOnly Property IsTemp() As Boolean
            Get
                IsTemp = _isTemp
            End Get
        End Property

        Public ReadOnly Property CrTime() As DateTime
            Get
                CrTime = _crTime
            End Get
        End Property

        ''' <summary>
        ''' IsActive is the only flag that can change after construction.
        ''' </summary>
        Public Property IsActive() As Boolean
            Get
                IsActive = _isActive
            End Get
            Set(ByVal value As Boolean)
                _isActive = value
            End Set
        End Property

        Public ReadOnly Property Entries() As Dictionary(Of Long, Entry.Base)
            Get
                Return _entries
            End Get
        End Property

        ''' <summary>
        ''' The ClearSession request carries no session id, so the server decides which session it
        ''' clears. The local entries are emptied afterwards whatever the reply says.
        ''' </summary>
        Public Sub Clear()
            Dim result As String = ""
            SimpleInterface.ExecuteProcess(ServerObject.Type.SearchHistory, _
                                           XML.Creator.ClearSession, result, 0, False, False)
            Entries.Clear()
        End Sub

        ''' <summary>
        ''' The server is told first, and the local name changes only if ExecuteProcess returns
        ''' without throwing.
        ''' </summary>
        Public Sub Rename(ByVal inName As String)
            Dim result As String = ""
            SimpleInterface.ExecuteProcess(ServerObject.Type.SearchHistory, _
                                           XML.Creator.RenameSession(Me, inName), result, 0, False, False)
            _name = inName
        End Sub

        ''' <summary>
        ''' Two sessions are equal when their ids match, so a session built by a later reload equals
        ''' the cached one with the same id.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If DirectCast(obj, History.Session).Id = Id Then
                Return True
            Else
                Return False
            End If
        End Function
    End Class
End Namespace

Namespace History.XML
''' <summary>
''' Builds the request XML for each search-history action: an "info" table with one row whose action
''' column holds a code from the enum below, plus that action's parameters.
''' </summary>
Public Class Creator
        ''' <summary>
        ''' Numeric action codes read by the search-history server object; only the numeric values
        ''' are sent.
        ''' </summary>
        Private Enum SBOSearchHistory_Action As Long
            GetSessionList = 1
            RemoveTempSession = 2
            SaveActiveSession = 3           ' remove temp session from list and save it as a persistent session.
            RemoveSession = 4
            OpenSession = 5
            AddEntryToSession = 6
            RenameSession = 7
            UpdateShEntry = 8
            OpenShEntry = 9
            RemoveShEntry = 10
            GetSessionItems = 11
            SaveSession = 12
            ClearSession = 13
            OpenEntries = 14
            RemoveShEntries = 15
            GetSessionFromRstId = 17
        End Enum

        Public Shared Function GetSessionList() As String
            Dim x As New Common.Data.XML.Manager
            x.AddTable("info")
            x.AddNew()
            x.ValNum("action") = SBOSearchHistory_Action.GetSessionList
            x.ValNum("INAVVSN") = 0
            Return x.Source
        End Function

        Public Shared Function SaveActiveSessionAs(ByVal name As String) As String
            Dim x As New Common.Data.XML.Manager
            x.AddTable("info")
            x.AddNew()
            x.ValNum("action") = SBOSearchHistory_Action.SaveActiveSession
            x.ValStr("shName") = name
            Return x.Source
        End Function

        Public Shared Function ClearSession() As String
            Dim x As New Common.Data.XML.Manager
            x.AddTable("info")
            x.AddNew()
            x.ValNum("action") = SBOSearchHistory_Action.ClearSession
            Return x.Source
        End Function

        Public Shared Function OpenSessionAsTemp(ByVal session As History.Session) As String
            Dim x As New Common.Data.XML.Manager
            x.AddTable("info")
            x.AddNew()
            x.ValNum("action") = SBOSearchHistory_Action.OpenSession
            x.ValNum("shId") = session.Id
            x.ValNum("inavVsn") = 0
            Return x.Source
        End Function

        Public Shared Function RenameSession(ByVal session As History.Session, ByVal name As String) As String
            Dim x As New Common.Data.XML.Manager
            x.AddTable("info")
            x.AddNew()
            x.ValNum("action") = SBOSearchHistory_Action.RenameSession
            x.ValNum("shId") = session.Id
            x.ValStr("shName") = name
            Return x.Source
        End Function

        Public Shared Function DeleteSession(ByVal session As History.Session) As String
            Dim x As New Common.Data.XML.Manager
            x.AddTable("info")
            x.AddNew()
            x.ValNum("action") = SBOSearchHistory_Action.RemoveSession
            x.ValNum("shId") = session.Id
            Return x.Source
        End Function

        ''' <summary>
        ''' A second table, "Entries", follows the info row, with one row per entry holding its
        ''' server id. An empty list yields the info row and an Entries table with no rows.
        ''' </summary>
        Public Shared Function DeleteEntries(ByVal entries As List(Of History.Entry.Base)) As String
            Dim x As New Common.Data.XML.Manager
            x.AddTable("info")
            x.AddNew()
            x.ValNum("action") = SBOSearchHistory_Action.RemoveShEntries
            x.AddTable("Entries")
            For Each entr As History.Entry.Base In entries
                x.AddNew()
                x.ValNum("serverId") = entr.Id
            Next
            Return x.Source
        End Function

        ''' <summary>
        ''' Same layout as DeleteEntries; only the action code differs.
        ''' </summary>
        Public Shared Function RefreshEntries(ByVal entries As List(Of History.Entry.Base)) As String
            Dim x As New Common.Data.XML.Manager
            x.AddTable("info")
            x.AddNew()
            x.ValNum("action") = SBOSearchHistory_Action.OpenEntries
            x.AddTable("Entries")
            For Each entr As History.Entry.Base In entries
                x.AddNew()
                x.ValNum("serverId") = entr.Id
            Next
            Return x.Source
        End Function

        Public Shared Function OpenEntry(ByVal entry As History.Entry.Base) As String
            Dim x As New Common.Data.XML.Manager
            x.AddTable("info")
            x.AddNew()
            x.ValNum("action") = SBOSearchHistory_Action.OpenShEntry
            x.ValNum("serverId") = entry.Id
            Return x.Source
        End Function

        ''' <summary>
        ''' svrTabid is sent as 0 here; CreateUpdate sends the entry's result-set id.
        ''' </summary>
        Public Shared Function AddEntry(ByVal cond As String) As String
            Dim x As New Common.Data.XML.Manager
            x.AddTable("info")
            x.AddNew()
            x.ValNum("action") = SBOSearchHistory_Action.AddEntryToSession
            x.ValStr("shCond") = cond
            x.ValNum("svrTabid") = 0
            Return x.Source
        End Function

        'For Python support, it's needed to get info from the saved entry and copy it to the new one
        Private Shared Function CreatePortableCondition(ByVal entry As History.Entry.Base, ByVal strSavedEntry As String) As String
            ' Builds the shEntry XML stored as an entry's condition. Key, belongto and serverId
            ' are carried over from the saved copy, whose first SHEntries row has a cond field
            ' that is itself XML with a shEntry row. Every other field comes from entry.
            Dim xSavedEntry As Common.Data.XML.Manager = New Common.Data.XML.Manager(strSavedEntry)
            Dim xShEntry As Common.Data.XML.Manager
            Dim oldkey As Integer = 0
            Dim belongto As Integer = 0
            Dim oldServerId As Integer = 0

            xShEntry = New Common.Data.XML.Manager

            ' When the saved XML is invalid or lacks those rows, the three ids stay 0.
            If xSavedEntry.IsValid Then
                If xSavedEntry.SetTable("SHEntries") AndAlso xSavedEntry.Next Then
                    Dim xCond As Common.Data.XML.Manager = New Common.Data.XML.Manager(xSavedEntry.ValStr("cond", False))
                    If xCond.SetTable("shEntry") AndAlso xCond.Next Then
                        oldkey = CInt(xCond.ValNum("key"))
                        belongto = CInt(xCond.ValNum("belongto"))
                        oldServerId = CInt(xCond.ValNum("serverId"))
                    End If
                End If
            End If

            xShEntry.AddTable("shEntry")
            xShEntry.AddNew()
            ' A zero key means none was found, so a fresh unique key is created. For example, a
            ' saved key of 42 stays 42, while a missing one becomes a new key.
            If oldkey = 0 Then
                xShEntry.ValNum("key") = Common.Tools.UniqueKey.CreateKey()
            Else
                xShEntry.ValNum("key") = oldkey
            End If
            xShEntry.ValStr("searchQuery") = entry.Cond
            xShEntry.ValNum("belongto") = belongto
            xShEntry.ValStr("displayName") = entry.strDisplayName_Portable
            xShEntry.ValNum("type") = CInt(entry.EtyType)
            xShEntry.ValNum("svrTabId") = entry.RstId
            xShEntry.ValNum("docCount") = entry.DocCnt
            xShEntry.ValNum("memCount") = entry.MemCnt
            xShEntry.ValNum("famCount") = entry.FamCnt
            xShEntry.ValDate("timeStamp") = entry.CrTme
            xShEntry.ValNum("idx") = entry.Idx
            xShEntry.ValNum("serverId") = oldServerId
            xShEntry.ValStr("srchWords") = entry.FtTerms
            xShEntry.ValStr("toolTip") = entry.strTooltip_Portable
            xShEntry.ValStr("subText") = entry.Text
            xShEntry.ValBool("isSubTextChanged") = entry.TextChanged
            Return xShEntry.Source
        End Function

        ''' <summary>
        ''' Wraps the portable condition as shCond in an update request addressed by the entry's
        ''' server id and result-set id.
        ''' </summary>
        Public Shared Function CreateUpdate(ByVal entry As History.Entry.Base, ByVal strSavedEntry As String) As String
            Dim x As New Common.Data.XML.Manager
            Dim cond As String = CreatePortableCondition(entry, strSavedEntry)
            x.AddTable("info")
            x.AddNew()
            x.ValNum("action") = SBOSearchHistory_Action.UpdateShEntry
            x.ValStr("shCond") = cond
            x.ValNum("svrTabid") = CLng(entry.RstId)
            x.ValNum("serverId") = entry.Id
            Return x.Source
        End Function

        Public Shared Function GetSessionFromRstId(ByVal rstId As Long) As String
            Dim x As New Common.Data.XML.Manager
            x.AddTable("info")
            x.AddNew()
            x.ValNum("action") = SBOSearchHistory_Action.GetSessionFromRstId
            x.ValNum("rstId") = rstId
            Return x.Source
        End Function
    End Class
End Namespace

Namespace History.XML
''' <summary>
''' Turns server replies into Session and entry objects by reading tables through
''' Common.Data.XML.Manager. A missing table or row leads to Nothing, an empty result or skipped
''' rows rather than an exception.
''' </summary>
Public Class Parser

        ''' <summary>
        ''' Each SHIndex row becomes a Session keyed by shId. The isTemp column is passed for both
        ''' IsTemp and IsActive, so a parsed session is active exactly when it is temporary. A
        ''' repeated shId makes Dictionary.Add throw.
        ''' </summary>
        Public Shared Function ParseSession(ByVal x As Common.Data.XML.Manager) As Dictionary(Of Long, Session)
            Dim d As New Dictionary(Of Long, Session)
            If Not x.SetTable("SHIndex") Then Return d
            While x.Next
                d.Add(x.ValNum("shId"), _
                      New Session(x.ValNum("shId"), _
                                  x.ValStr("name"), _
                                  x.ValBool("isTemp"), _
                                  x.ValDate("crTime"), _
                                  x.ValBool("isTemp")))
            End While
            Return d
        End Function

    ''' <summary>
    ''' Attaches each SHEntries row to the session named by its shid column, which must already be
    ''' in d or the lookup throws. Rows whose id is already in that session are skipped, so parsing
    ''' the same reply twice adds nothing.
    ''' </summary>
    Public Shared Sub ParseEntries(ByVal d As Dictionary(Of Long, Session), ByVal x As Common.Data.XML.Manager)
            If Not x.SetTable("SHEntries") Then Return
            While x.Next
                If d(x.ValNum("shid")).Entries.ContainsKey(x.ValNum("id")) Then Continue While

            ' cond holds a nested XML document that describes the entry.
            Dim cond As String = x.ValStr("cond")
            ' Bare ampersands are escaped so the nested XML parses, while the five named entities
            ' are left alone, e.g. "a&b&lt;c" becomes "a&amp;b&lt;c".
            Dim sanizedCond = Text.RegularExpressions.Regex.Replace(cond, "&(?!(amp|apos|quot|lt|gt);)", "&amp;")

            Dim xEntryCond As Common.Data.XML.Manager
            ' These are reset for each row because each Dim has an initializer.
            Dim typeEntry As Long = 0
            Dim resultCount As Long = 0
            Dim memcount As Long = 0
            Dim famcount As Long = 0

                xEntryCond = New Common.Data.XML.Manager(sanizedCond)
                ' Rows whose nested XML has no shEntry table are skipped.
                If Not xEntryCond.SetTable("shEntry") Then Continue While

                ' The counts are chosen on doccount. For example, doccount 0 with resultCount 7
                ' gives memcount 0, resultCount 7 and famcount 0, while doccount 5, memcount 3 and
                ' famcount 2 give memcount 5, resultCount 3 and famcount 2. With no shEntry row,
                ' all counts and the type stay 0.
                If xEntryCond.Next Then
                    typeEntry = xEntryCond.ValNum("type")
                    memcount = xEntryCond.ValNum("doccount")
                    If memcount = 0 Then
                        resultCount = xEntryCond.ValNum("resultCount")
                    Else
                        resultCount = xEntryCond.ValNum("memcount")
                        famcount = xEntryCond.ValNum("famcount")
                    End If
                End If

                Dim e As Entry.Base = Entry.Base.Create(x.ValNum("id"), 0, 0, 0, _
                                                        CType(typeEntry, VelneZa.History.Entry.EntryType), xEntryCond.ValNum("idx"), _
                                                        xEntryCond.ValStr("subtext"), _
                                                        x.ValNum("svrTabId"), memcount, resultCount, famcount, _
                                                        x.ValDate("crTime"), _
                                                        "", xEntryCond.ValBool("isSubTextChanged"))

                ' Create may return Nothing; such a row is dropped.
                If e IsNot Nothing Then
                    e.strTooltip_Portable = xEntryCond.ValStr("tooltip")
                    d(x.ValNum("shId")).Entries.Add(x.ValNum("id"), e)
                End If
            End While
        End Sub

        ''' <summary>
        ''' Only the id comes from the reply's first Session row. The name is the caller's, the
        ''' creation time is the local clock, and the session is marked active but not temporary.
        ''' </summary>
        Public Shared Function ParseNewSession(ByVal name As String, ByVal xml As String) As History.Session
            Dim x As New Common.Data.XML.Manager(xml)
            If x.SetTable("Session") AndAlso x.Next() Then
                Return New History.Session(CLng(x.ValNum("id")), name, False, DateTime.Now, True)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Sets Cond from the raw cond column of each histCond row, matched to d by histid; an id
        ''' missing from d throws.
        ''' </summary>
        Public Shared Sub ParseRefreshEntries(ByVal d As Dictionary(Of Long, History.Entry.Base), ByVal xml As String)
            Dim x As New Common.Data.XML.Manager(xml)
            If x.SetTable("histCond") Then
                While x.Next
                    d(x.ValNum("histid")).Cond = x.ValStr("cond", False)
                End While
            End If
        End Sub

        'For Python support, RefreshEntries returns a valid SessionEntry condition
        Public Shared Sub ParseRefreshEntries_Portable(ByVal d As Dictionary(Of Long, History.Entry.Base), ByVal xml As String)
            ' Each SHEntries row's cond is nested XML, and its shEntry searchquery becomes the
            ' Cond of the entry matched by the row's id. Rows without a nested shEntry row leave
            ' their entry unchanged.
            Dim x As New Common.Data.XML.Manager(xml)

            If x.SetTable("SHEntries") Then
                While x.Next
                    Dim xEntryCond As Common.Data.XML.Manager = New Common.Data.XML.Manager(x.ValStr("cond", False))
                    If xEntryCond.SetTable("shEntry") AndAlso xEntryCond.Next Then
                        d(x.ValNum("id")).Cond = xEntryCond.ValStr("searchquery", False)
                    End If
                End While
            End If
        End Sub

        'For Python support, AddEntry returns a valid SessionEntry condition
        Public Shared Function ParseAddEntry_Portable(ByVal xml As String, ByVal text As String, ByVal etyType As History.Entry.EntryType) As VelneZa.History.Entry.Base
            ' Only the first Info row is used, because the loop returns on its first pass. Nothing
            ' comes back when the table is missing or empty. Counts, result-set id and index start
            ' at 0, and the caller sets the condition.
            Dim x As New Common.Data.XML.Manager(xml)
            If x.SetTable("Info") Then
                While x.Next
                    Dim newEntry As VelneZa.History.Entry.Base = History.Entry.Base.Create(x.ValNum("id"), 0, 0, 0, _
                                                          etyType, 0, _
                                                          text, _
                                                          0, 0, 0, 0, _
                                                          x.ValDate("crTime"), _
                                                          0, False)
                    Return newEntry
                End While
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Reads only the first SHIndex row and maps isTemp to both flags, as ParseSession does.
        ''' </summary>
        Public Shared Function ParseGetSessionFromRstId(ByVal xml As String) As History.Session
            Dim x As New Common.Data.XML.Manager(xml)
            If x.SetTable("SHIndex") AndAlso x.Next() Then
                Dim session = New History.Session(x.ValNum("shId"), _
                      x.ValStr("name"), _
                      x.ValBool("isTemp"), _
                      x.ValDate("crTime"), _
                      x.ValBool("isTemp"))
                Return session
            End If
            Return Nothing
        End Function
    End Class
End Namespace
