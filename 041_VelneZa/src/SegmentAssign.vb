' Builds XML requests for server processes that assign member ids to segments, remove them again
' and query segments, and passes segment create, copy, detail and list calls on to
' SegmentSelection. Each request is a Common.Data.XML.Manager document with a one-row info table
' for the user and flags, followed by a table with one row per id. The document source goes to
' SimpleInterface.ExecuteProcess together with the process id, and resStr is passed through by
' reference.
Imports IxsaLix.Types
Imports Common.Data.XML

Public Class SegmentAssign

    ''' <summary>
    ''' Titelnummernliste von angegeebenen Segment entfernen
    ''' </summary>
    ''' <param name="usrId"></param>
    ''' <param name="sgtId"></param>
    ''' <param name="ids"></param>
    ''' <param name="resStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function DeAssignMemIds(usrId As Long, sgtId As Long, ids() As Integer, ByRef resStr As String) As Boolean
        ' The ids are sent as a famidlst table of fid rows built by CreateDeassignMemIdsXML.
        Dim procId As Integer = ServerObject.Type.Process_63_DeAssignsMemIdsFromMemList
        Dim xmlQry As String
        Dim nTabId As Integer = 0
        xmlQry = CreateDeassignMemIdsXML(usrId, sgtId, ids)

        Return SimpleInterface.ExecuteProcess(procId, xmlQry, resStr, nTabId, False, False)
    End Function

    Public Shared Function DeAssignMemIdsFromMembasedSegment(usrId As Long, sgtId As Long, ids() As Integer, ByRef resStr As String) As Boolean
        Dim procId As Integer = ServerObject.Type.InMembasedSgt '-> (0 bei Result-handling)
        Dim xmlQry As String

        Dim nTabId As Integer = 0
        Dim xmlMan As Manager
        xmlMan = New Manager()
        xmlMan.AddTable("info")
        xmlMan.AddNew()
        xmlMan.set_ValNum("usrid", usrId)
        xmlMan.set_ValNum("targetId", sgtId)
        ' action 2 and delCnt are sent with the memsgt rows; delCnt equals the number of ids, for
        ' example 3 for {4, 7, 9}.
        xmlMan.set_ValNum("action", 2)
        xmlMan.set_ValNum("delCnt", ids.Count)


        xmlMan.AddTable("memsgt")
        ' Integer ids widen to Long here; an empty array yields an info row with delCnt 0 and no
        ' memsgt rows.
        For Each id As Long In ids
            xmlMan.AddNew()
            xmlMan.set_ValNum("memId", id)
        Next


        xmlQry = xmlMan.Source

        Return SimpleInterface.ExecuteProcess(procId, xmlQry, resStr, nTabId, False, False)
    End Function

    ''' <summary>
    ''' Assing member ids in server to family from set of family-ids
    ''' </summary>
    ''' <param name="usrId"></param>
    ''' <param name="sgtId"></param>
    ''' <param name="memIds">memberids that could be assigned</param>
    ''' <param name="resStr"></param>
    ''' <returns>True if success</returns>
    ''' <remarks></remarks>
    Public Shared Function AssignMemIds(usrId As Long, sgtId As Long, memIds() As Integer, ByRef resStr As String) As Boolean
        ' Each row pairs the segment with one member, so sgtId 3 and ids {5, 9} give rows (3,5)
        ' and (3,9) for the pair overload.
        Dim ids(memIds.Length - 1, 1) As Long
        Dim i As Integer
        For i = 0 To memIds.Length - 1
            ids(i, 0) = sgtId
            ids(i, 1) = memIds(i)
        Next


        Return AssignMemIds(usrId, ids, resStr)
    End Function

    ''' <summary>
    ''' Takes rows of (segment, member), so one request can assign members to different segments.
    ''' </summary>
    Public Shared Function AssignMemIds(usrId As Long, ids(,) As Long, ByRef resStr As String) As Boolean
        Dim procId As Integer = ServerObject.Type.Process_51_AssignsMemIdToFamList
        Dim xmlQry As String

        Dim nTabId As Integer = 0
        Dim xmlMan As Manager
        xmlMan = New Manager()
        xmlMan.AddTable("info")
        xmlMan.AddNew()
        xmlMan.set_ValNum("usrid", usrId)
        xmlMan.set_ValBool("isNewVersion", True)

        xmlMan.AddTable("famsgt")

        ' Length counts every element and each row has two, so four elements give 4 / 2 - 1 = 1,
        ' and rows 0 and 1 are sent as s and m.
        For i As Long = 0 To ids.Length / 2 - 1
            xmlMan.AddNew()
            xmlMan.set_ValNum("s", ids(i, 0))
            xmlMan.set_ValNum("m", ids(i, 1))
        Next

        xmlQry = xmlMan.Source

        Return SimpleInterface.ExecuteProcess(procId, xmlQry, resStr, nTabId, False, False)
    End Function

    Public Shared Function CreateXMLRequest(sgtId As Long, isMemRequest As Boolean, ignorePms As Boolean) As String
        Dim xmlMan As Manager
        xmlMan = New Manager()
        xmlMan.AddTable("info")
        xmlMan.AddNew()
        xmlMan.set_ValBool("misspar", True)
        xmlMan.set_ValBool("ignorepms", ignorePms)
        ' The project id is included only when a project is active.
        If Projects.ProjectManager.ActiveProject IsNot Nothing Then
            xmlMan.set_ValNum("prjId", Projects.ProjectManager.ActiveProject.Id)
        End If

        ' Member requests send sgtid; other requests use fstsgtid with lvlcnt 1 for a positive id,
        ' and 0 with lvlcnt 0 for a zero or negative id.
        If isMemRequest Then
            xmlMan.set_ValNum("sgtid", sgtId)
        Else
            If sgtId > 0 Then 'sgtId > 0 (family based)
                xmlMan.set_ValNum("fstsgtid", sgtId)
                xmlMan.set_ValNum("lvlcnt", 1)
            Else
                xmlMan.set_ValNum("fstsgtid", 0)
                xmlMan.set_ValNum("lvlcnt", 0)

            End If
        End If
        Return xmlMan.Source
    End Function

    Private Shared Function CreateDeassignMemIdsXML(usrId As Long, sgtId As Long, ids() As Integer) As String
        Dim xmlmanager As Common.Data.XML.Manager = New Common.Data.XML.Manager()

        xmlmanager.AddTable("info")
        xmlmanager.AddNew()

        xmlmanager.set_ValNum("usrid", usrId)
        xmlmanager.set_ValBool("isNewVersion", True)
        xmlmanager.set_ValNum("sgtid", sgtId)
        xmlmanager.AddTable("famidlst")
        ' Each id becomes its own fid row under famidlst, after the single info row holding the
        ' user, the version flag and the segment.
        For Each id As Integer In ids
            xmlmanager.AddNew()
            xmlmanager.set_ValNum("fid", id)
        Next

        Return xmlmanager.Source
    End Function
End Class
''' <summary>
''' Shared pass-throughs to SegmentSelection.
''' </summary>
Public Class SegmentFunctions


    Public Shared Function SetSegmentDetails(sgtId As Long, userChanged As Boolean, titleCmtDscChanged As Boolean, filterChanged As Boolean, searchChanged As Boolean,
                                                    famObs As Boolean, mailFlag As Boolean, title As String, cmt As String, dsc As String, filterId As Long, searchId As Long, obsUsrId As Long, isCriticalSearch As Boolean, ByRef errMsg As String) As Boolean
        Return VelneZa.SegmentSelection.SetSegmentDetails(sgtId, userChanged, titleCmtDscChanged, filterChanged, searchChanged,
                                                    famObs, mailFlag, title, cmt, dsc, filterId, searchId, obsUsrId, isCriticalSearch, errMsg)

    End Function
    ''' <summary>
    ''' Neuanlage eines Segments am Server
    ''' </summary>
    ''' <param name="parId">0 if root</param>
    ''' <param name="txt"></param>
    ''' <param name="dsc"></param>
    ''' <param name="cmt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function AddServerSegment(parId As Long, txt As String, dsc As String, cmt As String, ByRef outNewSgt As SegmentModel, isMemberBased As Boolean, pms As Long) As Boolean
        Return VelneZa.SegmentSelection.AddSegment(parId, txt, dsc, cmt, outNewSgt, isMemberBased, pms)
    End Function

    Public Shared Function CopyServerSegment(sourceSgtId As Long, targetSgtId As Long, onlyStruct As Boolean, sgtToCopy As SegmentModel) As SegmentModel
        ' Count, name, description, comment, member basis and permissions come from sgtToCopy, so
        ' a Nothing argument throws NullReferenceException.
        Return SegmentSelection.CopySegment(sourceSgtId, targetSgtId, onlyStruct, sgtToCopy.Count, sgtToCopy.Name, sgtToCopy.Description, sgtToCopy.Comment, sgtToCopy.IsMemBased, sgtToCopy.Pms)
    End Function
    Public Shared ReadOnly Property SipServerSegmentList As Generic.Dictionary(Of Long, SegmentModel)
        Get


            Return SegmentSelection.GetSegmentList()
        End Get

    End Property

    ''' <summary>
    ''' The indexed form asks SegmentSelection for the list under sgtId with the flag set to True;
    ''' the plain form takes the full list.
    ''' </summary>
    Public Shared ReadOnly Property SipServerSegmentList(sgtId As Long) As Generic.Dictionary(Of Long, SegmentModel)
        Get
            Return SegmentSelection.GetSegmentList(sgtId, True)
        End Get
    End Property

End Class
