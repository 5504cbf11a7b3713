' Client-side access to document comments, comment statuses with their group permissions, and
' family comment history stored on the server. Each public call builds a request with one of the
' XML builder functions and sends it through SimpleInterface, under ServerObject.Type.InDocComment
' or, for history, InCmt. The reply is read with a Manager, which walks a named table row by row
' into DocumentComment, DocCmtStatus, FamilyComment or User.Model objects. Most builders tag their
' "info" row with a numeric action field, so each builder stays paired with the reader that
' expects its reply table. Group permission changes on a status flow through DocCmtStatGrpPmsList
' events, which recompute that status's Pms.
Imports Common.Data.XML
Imports System.Drawing
Public Class ServerDocComment

    '-------------------------------------------------------------------------------------------------------
    ' Fetch user names
    '-------------------------------------------------------------------------------------------------------

    Public Shared Function GetAllUsrInGroup(ByVal usrId As Long) As User.Model()
        ' Sends an action 10 request for usrId and turns each row of the reply's "User" table into
        ' a User.Model; an invalid reply or one without that table gives an empty array.
        Dim responseXml As String = SimpleInterface.GetServerResponse(ServerObject.Type.InDocComment, GetAllUsrInGrpXML(usrId))
        Dim usrList As New List(Of User.Model)
        Dim x As Manager = New Manager(responseXml)
        Dim usr As User.Model
        If (x.IsValid AndAlso x.SetTable("User")) Then
            While (x.Next())
                usr = New User.Model(x.ValNum("usrId"), x.ValStr("usrNme"))
                usr.Email = x.ValStr("email")
                usr.SurName = x.ValStr("nme")
                usr.PreName = x.ValStr("preNme")
                usrList.Add(usr)
            End While
        End If
        Return usrList.ToArray
    End Function

    ''' <summary>
    ''' Keeps the status with the largest Value among the comments' statuses, and the first one seen
    ''' wins a tie: values 2, 5, 5 return the first status with 5. The result is Nothing when there
    ''' are no comments or no Value exceeds 0. A StatId missing from the dictionary makes the
    ''' indexer throw KeyNotFoundException.
    ''' </summary>
    Public Shared Function GetHighestCommentStatusOfDocument(ByVal docID As Integer, ByVal memID As Integer) As Evaluation.Status.Model
        Dim cmtList As DocCommentList = GetCommentList(docID, memID)
        Dim statList As Dictionary(Of Integer, Evaluation.Status.Model) = Evaluation.Manager.GetStatusDict()
        Dim highestStatus As Evaluation.Status.Model = Nothing
        ' Starting at 0 means a status whose Value is 0 or negative is never chosen.
        Dim maxVal As Integer = 0
        For Each cmt As DocumentComment In cmtList.Values
            Dim statVal As Integer = statList(cmt.StatId).Value
            If (statVal > maxVal) Then
                maxVal = statVal
                highestStatus = statList(cmt.StatId)
            End If
        Next
        Return highestStatus
    End Function


    '-------------------------------------------------------------------------------------------------------
    ' Comment list
    '-------------------------------------------------------------------------------------------------------

    Public Shared Function GetCommentList(ByVal docId As Long, ByVal memId As Long) As DocCommentList
        ' Fetches and parses in one step; the parser is public, so any Manager that already holds
        ' a "DocCommentList" table can be turned into a list the same way.
        Return CreateCommentListFromXML(New Manager(SimpleInterface.GetServerResponse(ServerObject.Type.InDocComment, GetCommentListXML(docId, memId))))
    End Function
    Public Shared Function CreateCommentListFromXML(ByVal x As Manager) As DocCommentList
        Dim l As New DocCommentList
        If (x.IsValid AndAlso x.SetTable("DocCommentList")) Then
            While (x.Next())
                Dim cmt As New DocumentComment(x.ValNum("cmtId"), x.ValNum("docId"), x.ValNum("famid"), x.ValNum("statid"), x.ValStr("cmtText"))
                ' Each row carries creator and last-modifier details side by side under cr* and
                ' lMod* column names, and both become full User.Model objects with email and
                ' names.
                Dim crUsr As New User.Model(x.ValNum("crUsr"), x.ValStr("crUsrNme"))
                Dim lModUsr As New User.Model(x.ValNum("lModUsr"), x.ValStr("lModUsrNme"))
                lModUsr.Email = x.ValStr("lModEmail")
                crUsr.Email = x.ValStr("crEmail")
                lModUsr.PreName = x.ValStr("lModPreName")
                crUsr.PreName = x.ValStr("crPreName")
                lModUsr.SurName = x.ValStr("lModSurName")
                crUsr.SurName = x.ValStr("crSurName")
                cmt.CC = x.ValStr("cc")
                cmt.DocNo = x.ValStr("docNo")
                cmt.KD = x.ValStr("kd")
                cmt.LMod = x.ValDate("lMod")
                cmt.CrDate = x.ValDate("crDte")
                cmt.LModUsr = lModUsr
                cmt.CrUsr = crUsr
                ' A repeated cmtId keeps the first row; later rows with the same id are dropped
                ' instead of throwing.
                If (Not l.ContainsKey(cmt.CmtId)) Then l.Add(cmt.CmtId, cmt)
            End While
        End If
        Return l
    End Function
    Public Shared Function RemoveComment(ByVal cmtId As Long) As Boolean
        Dim objType As ServerObject.Type = ServerObject.Type.InDocComment
        Dim command As String = GetRemCommentXML(cmtId)
        Dim response As String = ""
        Dim responseCode As Integer = 0
        ' The response text and code are discarded, and only ExecuteProcess's own Boolean reaches
        ' the caller.
        Return SimpleInterface.ExecuteProcess(objType, command, response, responseCode, False, False)
    End Function
    Public Shared Function ModifyComment(ByVal cmtId As Long, ByVal statId As Long, ByVal inCmt As String) As Boolean
        Dim ok As Boolean
        Dim responseCode As Long = -1
        Dim response As String = ""
        ' ExecuteProcess's return value is ignored and the outcome is judged by responseCode
        ' alone; it starts at -1, so unless the call sets it to 0 an exception follows. The edit
        ' request sends -1 for docId and memId.
        SimpleInterface.ExecuteProcess(ServerObject.Type.InDocComment, GetAddEditComment(cmtId, -1, -1, statId, inCmt, True), response, responseCode, False, False)
        If (responseCode = 0) Then
            ok = True
        Else
            ' The server's response text becomes the exception message, so this method either
            ' returns True or throws.
            Throw New Exception(response)
        End If
        Return ok
    End Function
    Public Shared Function AddComment(ByVal docId As Long, ByVal memId As Long, ByVal statId As Long, ByVal inCmt As String) As DocumentComment
        Dim responseCode As Long = 0
        Dim response As String = ""
        Dim x As Manager
        Dim newId As Long = -1
        Dim success As Boolean = False
        ' The add request sends cmtId -1; the new id comes back in the reply's "info" table.
        If (SimpleInterface.ExecuteProcess(ServerObject.Type.InDocComment, GetAddEditComment(-1, docId, memId, statId, inCmt, False), response, responseCode, False, False)) Then
            x = New Manager(response)
            If (x.IsValid AndAlso x.SetTable("info") AndAlso x.Next()) Then
                newId = x.ValNum("cmtId")
                success = x.ValBool("success")
            End If
        End If
        ' The server's cmtId is kept only when the same row's success flag is true; otherwise the
        ' id is -1 even if one was returned.
        If (Not success) Then newId = -1
        ' The result is always built locally, whether or not the server call worked: FamId 0,
        ' Date.Now and User.Login.ActiveUser for both creation and modification. Callers detect
        ' failure through CmtId = -1.
        Return New DocumentComment(newId, docId, 0, statId, inCmt, Date.Now, User.Login.ActiveUser, Date.Now, User.Login.ActiveUser)
    End Function

    '-------------------------------------------------------------------------------------------------------
    ' Comment status modifiers
    '-------------------------------------------------------------------------------------------------------
    Public Shared Function RemoveCmtStatus(ByVal statId As Long) As Boolean
        Dim objType As ServerObject.Type = ServerObject.Type.InDocComment
        Dim command As String = GetRemCmtStatXML(statId)
        Dim response As String = ""
        Dim responseCode As Integer = 0
        Return SimpleInterface.ExecuteProcess(objType, command, response, responseCode, False, False)
    End Function
    Public Shared Function ModifyCmtStatus(ByVal statId As Long, ByVal text As String, ByVal val As Long, ByVal clr As Color, ByVal icon As Image) As Boolean
        Dim objType As ServerObject.Type = ServerObject.Type.InDocComment
        ' The existing statId plus isEdit True produce an action 4 request that replaces text,
        ' value, colour and icon.
        Dim command As String = GetAddEditCmtStatXML(statId, text, clr, val, True, icon)
        Dim response As String = ""
        Dim responseCode As Integer = 0
        Return SimpleInterface.ExecuteProcess(objType, command, response, responseCode, False, False)
    End Function

    Public Shared Function AddCmtStatus(ByVal text As String, ByVal val As Long, ByVal clr As Color) As DocCmtStatus
        ' With no icon, the request carries an empty "staticon" string.
        Return AddCmtStatus(text, val, clr, Nothing)
    End Function

    Public Shared Function SetCmtStatusGroupPms(ByVal pms As DocCmtStatGrpPms()) As Object
        Dim xmlCall As String = GetSetCmtStatusGroupPmsXML(pms)
        Dim response As String = ""
        Dim responseCode As Integer = 0
        ' The Boolean from ExecuteProcess is returned boxed as Object.
        Return SimpleInterface.ExecuteProcess(ServerObject.Type.InDocComment, xmlCall, response, responseCode, False, False)
    End Function

    Public Shared Function AddCmtStatus(ByVal text As String, ByVal val As Long, ByVal clr As Color, ByVal icon As Image) As DocCmtStatus
        Dim responseCode As Long = 0
        Dim response As String = ""
        Dim x As Manager
        Dim newId As Long = -1
        ' The add request sends statid -1, and unlike AddComment no success flag is checked: any
        ' "info" row's statId is taken.
        If (SimpleInterface.ExecuteProcess(ServerObject.Type.InDocComment, GetAddEditCmtStatXML(-1, text, clr, val, False, icon), response, responseCode, False, False)) Then
            x = New Manager(response)
            If (x.IsValid AndAlso x.SetTable("info") AndAlso x.Next()) Then newId = x.ValNum("statId")
        End If
        ' The returned status has Id -1 if the call failed or the reply lacked an "info" row; its
        ' Pms and GroupPmsList start unset and empty.
        Return New DocCmtStatus(newId, text, val, clr, icon)
    End Function

    Public Shared Function GetCmtStatForResultList(ByVal docIds() As Long) As String
        ' Differs from GetCmtStatForPatentView only in the flag, which selects action 101 here and
        ' 102 there; the raw reply XML is returned unparsed.
        Return SimpleInterface.GetServerResponse(ServerObject.Type.InDocComment, GetCmtStatForResultListXML(docIds, True))
    End Function

    Public Shared Function ExecuteDocCmtSearch(ByVal xmlCond As String, ByVal usrId As Long, ByVal intern As Boolean) As String
        ' The condition XML travels as a plain string field, and the reply comes back unparsed.
        Dim xmlCall As String = ExecuteDocCmtSearchXML(xmlCond, usrId)
        Return SimpleInterface.GetServerResponse(ServerObject.Type.InDocComment, xmlCall)
    End Function

    Public Shared Function GetCmtStatForPatentView(ByVal docIds() As Long) As String
        Return SimpleInterface.GetServerResponse(ServerObject.Type.InDocComment, GetCmtStatForResultListXML(docIds, False))
    End Function

    Public Shared Function GetCmtStatusList() As DocCmtStatusList
        Return CreateCmtStatusListFromXML(New Manager(SimpleInterface.GetServerResponse(ServerObject.Type.InDocComment, GetCmtStatListXML())))
    End Function

    Public Shared Function CreateCmtStatusListFromXML(ByVal x As Manager) As DocCmtStatusList
        ' Two passes whose order matters: "CmtStatusList" rows create the statuses, and
        ' "CmtStatusGrpRel" rows can then attach only to statuses already created.
        Dim l As New DocCmtStatusList
        If (x.IsValid) Then
            If (x.SetTable("CmtStatusList")) Then
                While (x.Next())

                    Dim s As DocCmtStatus

                    ' Pms is first taken from the row's pms column, but any relation row added
                    ' further down overwrites it.
                    s = New DocCmtStatus(x.ValNum("statId"), x.ValStr("txt"), x.ValNum("val"), x.ValNum("pms"), x.ValNum("clr"))
                    Dim iconBase64 As String = x.ValStr("ico")
                    ' A blank or whitespace "ico" value leaves Icon Nothing; a non-blank one is
                    ' decoded the reverse way GetAddEditCmtStatXML encodes it.
                    If (iconBase64.Trim.Length > 0) Then s.Icon = Common.Imaging.Graphics.ImageFromBase64(iconBase64)
                    Try
                        ' A duplicate statId keeps the first row, and any exception here is
                        ' reported without stopping the loop.
                        If (Not l.ContainsKey(s.Id)) Then l.Add(s.Id, s)
                    Catch ex As Exception
                        Common.Diagnostics.ErrorReporting.ReportError(ex)
                    End Try
                End While
            End If

            If (x.SetTable("CmtStatusGrpRel")) Then
                While (x.Next())
                    Dim statId As Long = x.ValNum("statId")
                    ' Relation rows for a statId absent from the first table are dropped.
                    If (l.ContainsKey(statId)) Then
                        ' The Add raises SomethingChanged, which makes the status recompute Pms as
                        ' the largest group Pms for its own Id: relations with Pms 1 and 3 give
                        ' Pms 3. A second row for the same grpId replaces the first.
                        l(statId).GroupPmsList.Add(New DocCmtStatGrpPms(x.ValNum("grpId"), statId, x.ValNum("pms"), x.ValNum("orgpms")))
                    End If
                End While
            End If

        End If
        Return l
    End Function

    '-------------------------------------------------------------------------------------------------------
    ' Family comments
    '-------------------------------------------------------------------------------------------------------
    Public Shared Function GetCommentHistory(ByVal memId As Long, ByVal famId As Long) As FamCommentList
        ' Uses ServerObject.Type.InCmt rather than InDocComment, and the request is marked by a
        ' gethstr flag instead of an action number.
        Dim responseXml As String = SimpleInterface.GetServerResponse(ServerObject.Type.InCmt, GetCommentHistoryXML(memId, famId))
        Dim x As Manager = New Manager(responseXml)
        Dim cmtList As New FamCommentList
        If (x.IsValid AndAlso x.SetTable("CommentHistory")) Then
            While (x.Next())
                ' History users carry only id and name; email and name parts are not read here.
                Dim c As New FamilyComment(x.ValNum("famId"), x.ValStr("cmt"))
                c.Created = x.ValDate("crtme")
                c.LastModified = x.ValDate("lmod")
                c.CreationUser = New User.Model(x.ValNum("crUsr"), x.ValStr("crUsrNme"))
                c.LastModUser = New User.Model(x.ValNum("lModUsr"), x.ValStr("lModUsrNme"))
                cmtList.Add(c)
            End While
        End If
        Return cmtList
    End Function

#Region "XML pesudo serialization"
    ''' <summary>
    ''' Every builder writes one row into an "info" table and returns the Manager's Source XML text.
    ''' </summary>
    Private Shared Function GetAllUsrInGrpXML(ByVal usrId As Long) As String
        Dim x As New Manager
        x.AddTable("info")
        x.AddNew()
        x.ValNum("action") = 10
        x.ValNum("usrid") = usrId
        Return x.Source
    End Function
    Public Shared Function ExecuteDocCmtSearchXML(ByVal xmlCond As String, ByVal usrId As Long) As String
        Dim x As New Manager
        x.AddTable("info")
        x.AddNew()
        x.ValNum("action") = 100
        x.ValNum("usrid") = usrId
        x.ValStr("cond") = xmlCond
        Return x.Source
    End Function
    Public Shared Function GetCmtStatForResultListXML(ByVal docIds() As Long, ByVal isForResultList As Boolean) As String
        Dim x As New Manager
        x.AddTable("info")
        x.AddNew()
        ' IIf picks 101 for the result list and 102 otherwise; both are Long.
        x.ValNum("action") = IIf(isForResultList, 101L, 102L)
        ' A second "doclst" table holds one row per document id, and an empty array adds no rows.
        x.AddTable("doclst")
        For Each docId As Long In docIds
            x.AddNew()
            x.ValNum("docid") = docId
        Next
        Return x.Source
    End Function
    Public Shared Function GetCmtStatListXML() As String
        Dim x As New Manager
        x.AddTable("info")
        x.AddNew()
        x.ValNum("action") = 5
        Return x.Source
    End Function
    Private Shared Function GetRemCmtStatXML(ByVal statId As Long) As String
        Dim x As New Manager
        x.AddTable("info")
        x.AddNew()
        x.ValNum("action") = 3
        x.ValNum("statid") = statId
        Return x.Source
    End Function

    Private Shared Function GetSetCmtStatusGroupPmsXML(ByVal pms As DocCmtStatGrpPms()) As String
        Dim x As New Manager
        x.AddTable("info")
        x.AddNew()
        x.ValNum("action") = 11
        x.AddTable("GroupPms")
        For Each pm As DocCmtStatGrpPms In pms
            x.AddNew()
            x.ValNum("statid") = pm.StatId
            x.ValNum("grpid") = pm.GrpId
            ' The enum is sent as an Int32, and OrgPms is not sent.
            x.ValNum("pms") = Convert.ToInt32(pm.Pms)
        Next
        Return x.Source
    End Function

    Private Shared Function GetAddEditCmtStatXML(ByVal statId As Long, ByVal text As String, ByVal clr As Color, ByVal val As Long, ByVal isEdit As Boolean, ByVal icon As Image) As String
        Dim x As New Manager
        Dim iconBase64 As String = ""
        ' A Nothing icon becomes an empty string, which CreateCmtStatusListFromXML reads back as
        ' no icon.
        If (icon IsNot Nothing) Then iconBase64 = Common.Imaging.Graphics.ImageToBase64(icon)
        x.AddTable("info")
        x.AddNew()
        x.ValNum("statid") = statId
        x.ValStr("stattxt") = text
        x.ValStr("staticon") = iconBase64
        ' ToArgb packs the colour into one integer, which the reader turns back with
        ' Color.FromArgb.
        x.ValNum("statclr") = clr.ToArgb
        x.ValNum("statval") = val
        ' Adds send statid -1, and the action number alone tells add (2) from edit (4).
        If (isEdit) Then
            x.ValNum("action") = 4
        Else
            x.ValNum("action") = 2
        End If
        Return x.Source
    End Function

    '---------------------------------------------------------------------------------------------------------------------
    ' Family comments
    '---------------------------------------------------------------------------------------------------------------------


    Private Shared Function GetCommentHistoryXML(ByVal memId As Long, ByVal famId As Long) As String
        Dim x As New Manager
        x.AddTable("info")
        x.AddNew()
        x.ValBool("gethstr") = True
        x.ValNum("memid") = memId
        x.ValNum("famId") = famId
        Return x.Source
    End Function

    '---------------------------------------------------------------------------------------------------------------------
    ' Document comments
    '---------------------------------------------------------------------------------------------------------------------

    Private Shared Function GetAddEditComment(ByVal cmtId As Long, ByVal docId As Long, ByVal memId As Long, ByVal statId As Long, ByVal cmtText As String, ByVal isEdit As Boolean) As String
        Dim x As New Manager
        x.AddTable("info")
        x.AddNew()
        ' Adds and edits share these fields: an edit sends docId and memId -1, and an add sends
        ' cmtid -1.
        x.ValNum("docId") = docId
        x.ValNum("memId") = memId
        x.ValNum("statid") = statId
        x.ValStr("cmttext") = cmtText
        x.ValNum("cmtid") = cmtId
        If (isEdit) Then
            x.ValNum("action") = 8
        Else
            x.ValNum("action") = 6
        End If
        Return x.Source
    End Function
    Private Shared Function GetRemCommentXML(ByVal cmtId As Long) As String
        Dim x As New Manager
        x.AddTable("info")
        x.AddNew()
        x.ValNum("action") = 7
        x.ValNum("cmtid") = cmtId
        Return x.Source
    End Function
    Public Shared Function GetCommentListXML(ByVal docId As Long, ByVal memId As Long) As String
        Dim x As New Manager
        x.AddTable("info")
        x.AddNew()
        x.ValNum("action") = 9
        x.ValNum("docid") = docId
        x.ValNum("memid") = memId
        Return x.Source
    End Function
#End Region

End Class

#Region "Basic data types"
Public Class FamCommentList
    Inherits List(Of FamilyComment)
End Class
''' <summary>
''' Keyed by DocCmtStatus.Id.
''' </summary>
Public Class DocCmtStatusList
    Inherits Dictionary(Of Long, DocCmtStatus)
End Class
''' <summary>
''' Keyed by DocumentComment.CmtId.
''' </summary>
Public Class DocCommentList
    Inherits Dictionary(Of Long, DocumentComment)
End Class

''' <summary>
''' Dates default to the zero-tick DateTime, and both users stay Nothing until assigned.
''' </summary>
Public Class FamilyComment
    Public FamId As Long = 0
    Public Comment As String = ""
    Public LastModified As DateTime = New Date(0)
    Public Created As DateTime = New Date(0)
    Public LastModUser As User.Model
    Public CreationUser As User.Model
    Public Sub New(ByVal inFamId As Long, ByVal inCmt As String)
        FamId = inFamId
        Comment = inCmt
    End Sub

End Class
''' <summary>
''' Both user fields default to a -1 "&lt;UNDEFINED&gt;" model, so they are never Nothing unless a
''' constructor passes Nothing.
''' </summary>
Public Class DocumentComment
    Public CmtId As Long = 0
    Public FamId As Long = 0
    Public DocId As Long = 0
    Public CC As String = ""
    Public DocNo As String = ""
    Public KD As String = ""
    Public LMod As DateTime = New Date(0)
    Public LModUsr As New User.Model(-1, "<UNDEFINED>")
    Public CrDate As DateTime = New Date(0)
    Public CrUsr As New User.Model(-1, "<UNDEFINED>")
    ''' <summary>
    ''' Constructors take a Long but this field is an Integer, so a value outside the Integer range
    ''' throws OverflowException on assignment.
    ''' </summary>
    Public StatId As Integer
    Public Comment As String = ""
    Public Sub New()

    End Sub
    Public Sub New(ByVal inCmtId As Long, ByVal inDocId As Long, ByVal inFamId As Long, ByVal inStatId As Long, ByVal inCmt As String)
        CmtId = inCmtId
        DocId = inDocId
        FamId = inFamId
        StatId = inStatId
        Comment = inCmt
    End Sub
    Public Sub New(ByVal inCmtId As Long, ByVal inDocId As Long, ByVal inFamId As Long, ByVal inStatId As Long, ByVal inCmt As String, _
                   ByVal inCrDte As DateTime, ByVal inCrUsr As User.Model, ByVal inLMod As DateTime, ByVal inLModUsr As User.Model)
        CmtId = inCmtId
        DocId = inDocId
        FamId = inFamId
        StatId = inStatId
        Comment = inCmt
        CrDate = inCrDte
        CrUsr = inCrUsr
        LMod = inLMod
        LModUsr = inLModUsr
    End Sub

End Class
Public Class DocStatRel
    Public DocId As Long = 0
    Public StatId As Long = 0
    Public Sub New()

    End Sub
    Public Sub New(ByVal inDocId As Long, ByVal inStatId As Long)
        DocId = inDocId
        StatId = inStatId
    End Sub
End Class

''' <summary>
''' Add and the public Remove overloads raise SomethingChanged once per call; entries changed
''' through List members such as Clear or Insert raise nothing.
''' </summary>
Public Class DocCmtStatGrpPmsList
    Inherits List(Of DocCmtStatGrpPms)

    Public Event SomethingChanged()

    Public Overloads Sub Add(ByVal grpPms As DocCmtStatGrpPms)
        Add(New DocCmtStatGrpPms() {grpPms})
    End Sub
    Public Overloads Sub Add(ByVal grpPms As DocCmtStatGrpPms())
        ' Entries already in the list that match an incoming (StatId, GrpId) are removed silently
        ' first, so Add replaces rather than duplicates and raises a single event.
        Remove(grpPms, False)
        For Each p As DocCmtStatGrpPms In grpPms
            MyBase.Add(p)
        Next
        RaiseEvent SomethingChanged()
    End Sub

    Public Overloads Sub Remove(ByVal grpPms As DocCmtStatGrpPms)
        Remove(New DocCmtStatGrpPms() {grpPms})
    End Sub
    Public Overloads Sub Remove(ByVal grpPms As DocCmtStatGrpPms())
        Remove(grpPms, True)
    End Sub

    Private Overloads Sub Remove(ByVal grpPms As DocCmtStatGrpPms(), ByVal withEvent As Boolean)
        ' Matches are collected first because removing from Me inside For Each would throw
        ' InvalidOperationException. toBeRemoved is this same class, so its Add queues a list
        ' entry only once even when several elements of grpPms match it.
        Dim toBeRemoved As New DocCmtStatGrpPmsList
        For Each s As DocCmtStatGrpPms In Me
            For Each p As DocCmtStatGrpPms In grpPms
                If (s.StatId = p.StatId And s.GrpId = p.GrpId) Then
                    toBeRemoved.Add(s)
                End If
            Next
        Next
        For Each r As DocCmtStatGrpPms In toBeRemoved
            ' DocCmtStatGrpPms does not override Equals, so this removes the very instance that
            ' was found.
            MyBase.Remove(r)
        Next
        If (withEvent) Then RaiseEvent SomethingChanged()
    End Sub


End Class

''' <summary>
''' One group's permission on one status; OrgPms holds the value read from the "orgpms" column next
''' to the current Pms.
''' </summary>
Public Class DocCmtStatGrpPms

    Public GrpId As Long = 0
    Public StatId As Long = 0
    Public Pms As DocCmtStatPms = DocCmtStatPms.notSet

    Public OrgPms As DocCmtStatPms = DocCmtStatPms.notSet

    Public Sub New()

    End Sub
    Public Sub New(ByVal inGrpId As Long, ByVal inStatId As Long, ByVal inPms As DocCmtStatPms)
        GrpId = inGrpId
        StatId = inStatId
        Pms = inPms
    End Sub

    Public Sub New(ByVal inGrpId As Long, ByVal inStatId As Long, ByVal inPms As DocCmtStatPms, ByVal inOrgPms As DocCmtStatPms)
        GrpId = inGrpId
        StatId = inStatId
        Pms = inPms
        OrgPms = inOrgPms
    End Sub

End Class


Public Class DocCmtStatus
    Public Id As Long = 0
    Public Text As String = ""
    Public Value As Integer = 0
    Public Pms As DocCmtStatPms = DocCmtStatPms.notSet
    Public Color As Color = System.Drawing.Color.White
    Public Icon As Image

    ''' <summary>
    ''' Declared WithEvents so that every Add or public Remove on the list runs UpdatePms for this
    ''' status.
    ''' </summary>
    Public WithEvents GroupPmsList As New DocCmtStatGrpPmsList

    Public Sub New()

    End Sub

    Public Sub New(ByVal inId As Long, ByVal inText As String)
        Id = inId
        Text = inText
    End Sub

    Public Sub New(ByVal inId As Long, ByVal inText As String, ByVal inValue As Long, ByVal inClr As Color)
        Id = inId
        Text = inText
        Value = inValue
        Color = inClr
    End Sub

    Public Sub New(ByVal inId As Long, ByVal inText As String, ByVal inValue As Long, ByVal inClrARGB As Long)
        Id = inId
        Text = inText
        Value = inValue
        Color = System.Drawing.Color.FromArgb(inClrARGB)
    End Sub

    Public Sub New(ByVal inId As Long, ByVal inText As String, ByVal inValue As Long, ByVal inPms As Long, ByVal inClrARGB As Long)
        Id = inId
        Text = inText
        Value = inValue
        ' The Long is converted implicitly to the enum type.
        Pms = inPms
        Color = System.Drawing.Color.FromArgb(inClrARGB)
    End Sub

    Public Sub New(ByVal inId As Long, ByVal inText As String, ByVal inValue As Long, ByVal inClr As Color, ByVal inIcon As Image)
        Id = inId
        Text = inText
        Value = inValue
        Color = inClr
        Icon = inIcon
    End Sub

    ''' <summary>
    ''' Init and InitFromStat leave Pms and GroupPmsList untouched.
    ''' </summary>
    Public Sub Init(ByVal inId As Long, ByVal inText As String, ByVal inValue As Long, ByVal inClr As Color, ByVal inIcon As Image)
        Id = inId
        Text = inText
        Value = inValue
        Color = inClr
        Icon = inIcon
    End Sub

    Public Sub InitFromStat(ByVal s As DocCmtStatus)
        Init(s.Id, s.Text, s.Value, s.Color, s.Icon)
    End Sub

    Public ReadOnly Property IconOK() As Boolean
        Get
            Return (Icon IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Only Id, Text, Value, Color and Icon are copied; the clone shares the same Image object and
    ''' starts with an empty GroupPmsList and unset Pms.
    ''' </summary>
    Public Function Clone() As DocCmtStatus
        Return New DocCmtStatus(Id, Text, Value, Color, Icon)
    End Function

    Private Sub UpdatePms()
        ' Only entries whose StatId equals this Id count, and the maximum starts at 0, so an empty
        ' list or no match sets Pms to 0. Entries with 2 and 4 give 4.
        Dim maxPms As Integer = 0
        For Each p As DocCmtStatGrpPms In GroupPmsList
            If (p.StatId = Id AndAlso p.Pms > maxPms) Then maxPms = p.Pms
        Next
        Pms = maxPms
    End Sub

    Private Sub GroupPmsList_SomethingChanged() Handles GroupPmsList.SomethingChanged
        UpdatePms()
    End Sub
End Class
#End Region
