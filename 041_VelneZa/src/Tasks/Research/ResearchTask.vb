' Models research tasks and keeps the client-side cache of them. ResearchTask adds a project id,
' an archive flag, and duplicate-free lists of user ids and document-comment status ids to
' BaseTask. ResearchTaskManager holds all known tasks in one shared dictionary keyed by task id.
' The dictionary is filled either by InitOnLogin from XML given at login, or on the first read of
' ResearchTasks, which asks the server. Create, delete and archive update the cache after sending
' their request. The other calls only send a request to server type InpResearchTask and sometimes
' parse the reply.
Imports VelneZa.Tasks.Research.Xml

Namespace Tasks.Research
Public Class ResearchTask

    Inherits BaseTask

#Region "mem"

    Private _user As New System.Collections.Generic.List(Of Long)
    Private _docCmtStatus As New System.Collections.Generic.List(Of Long)
    Private _projectId As Long
    Private _archive As Boolean

#End Region

#Region "ctor/dtor"

    ''' <summary>
    ''' The kind is always ResearchTask. The user, status and document-comment status lists start
    ''' empty and are filled by the parser after construction.
    ''' </summary>
    Public Sub New(inId As Long, inName As String, inProjectId As Long, inLMod As DateTime, inLModUsr As Long, inCrTme As DateTime, inCrUsr As Long, inCmt As String, inArchive As Boolean)

        MyBase.New(TaskType.ResearchTask, inId, inName, inLMod, inLModUsr, inCrTme, inCrUsr, inCmt)

        _projectId = inProjectId
        _archive = inArchive

    End Sub

#End Region

#Region "fkt"

    ''' <summary>
    ''' Skips ids already present, so repeated rows in a reply do not create duplicate users.
    ''' </summary>
    Public Sub AddUser(userId As Long)
        If Not _user.Contains(userId) Then
            _user.Add(userId)
        End If
    End Sub

    ''' <summary>
    ''' Skips ids already present, in the same way as AddUser.
    ''' </summary>
    Public Sub AddDocCmtStatus(statusId As Long)
        If Not _docCmtStatus.Contains(statusId) Then
            _docCmtStatus.Add(statusId)
        End If
    End Sub

#End Region

#Region "prop"

    ''' <summary>
    ''' Settable so that SetArchive can flip the cached value without reloading the task.
    ''' </summary>
    Public Property Archive As Boolean
        Get
            Return _archive
        End Get
        Set(value As Boolean)
            _archive = value
        End Set
    End Property

    Public ReadOnly Property ProjectId As Long
        Get
            Return _projectId
        End Get
    End Property

    ''' <summary>
    ''' Returns the live list, so changes made through it skip the duplicate check in
    ''' AddDocCmtStatus.
    ''' </summary>
    Public ReadOnly Property DocCmtStatus As System.Collections.Generic.List(Of Long)
        Get
            Return _docCmtStatus
        End Get
    End Property

#End Region

End Class

Public Class ResearchTaskManager

#Region "mem"

    ''' <summary>
    ''' Stays Nothing until InitOnLogin runs or ResearchTasks is first read. Every caller shares
    ''' this one instance.
    ''' </summary>
    Private Shared _researchTasks As Dictionary(Of Long, ResearchTask)

#End Region

#Region "ResearchTasks"
    Public Shared ReadOnly Property ResearchTasks As Dictionary(Of Long, ResearchTask)
        Get

            ' Only the first read goes to the server. Later reads return the same dictionary, so
            ' server-side changes not made through this class are not seen until InitOnLogin
            ' replaces it.
            If _researchTasks Is Nothing Then

                Dim xTmp = ""
                Dim xSource = ResearchTaskXmlCreator.GetResearchTasks
                SimpleInterface.ExecuteProcess(ServerObject.Type.InpResearchTask, xSource, xTmp, 0, False, False)

                _researchTasks = ResearchTaskXmlParser.GetResearchTasks(New Common.Data.XML.Manager(xTmp))

            End If

            Return _researchTasks
        End Get
    End Property
#End Region

#Region "AddResearchTask"
    ''' <summary>
    ''' Replaces the whole cache with the tasks parsed from the given login XML and drops any
    ''' earlier entries.
    ''' </summary>
    Shared Sub InitOnLogin(x As Common.Data.XML.Manager)
        _researchTasks = ResearchTaskXmlParser.GetResearchTasks(x)
    End Sub

    Public Shared Function CreateResearchTask(name As String, projectId As Long, statusIds As System.Collections.Generic.List(Of Long), cmt As String, docCmtStatusIds As System.Collections.Generic.List(Of Long)) As ResearchTask

        ' If nothing was loaded yet, the full list is loaded here first, so the new task joins
        ' the complete cache.
        If _researchTasks Is Nothing Then
            _researchTasks = ResearchTasks
        End If

        Dim xTmp = ""
        Dim xSource = ResearchTaskXmlCreator.CreateResearchTask(name, projectId, statusIds, cmt, docCmtStatusIds)
        SimpleInterface.ExecuteProcess(ServerObject.Type.InpResearchTask, xSource, xTmp, 0, False, False)

        ' The reply is parsed with the same parser as the full list, and its first entry is taken
        ' to be the new task. If the reply has no resTask row, First throws. If that id is already
        ' cached, Dictionary.Add throws. Both happen after the server request has already been
        ' sent.
        Dim x = ResearchTaskXmlParser.GetResearchTasks(New Common.Data.XML.Manager(xTmp))

        _researchTasks.Add(x.First.Key, x.First.Value)
        Return x.First.Value

    End Function
#End Region

#Region "AddPatent"
    ''' <summary>
    ''' Sends the request only. Cached tasks hold no document list, so nothing local changes.
    ''' </summary>
    Public Shared Sub AddPatent(resTaskId As Long, docId As Long, statId As Long)
        Dim xSource = ResearchTaskXmlCreator.AddPatent(resTaskId, docId, statId)
        Dim xTmp = ""
        SimpleInterface.ExecuteProcess(ServerObject.Type.InpResearchTask, xSource, xTmp, 0, False, False)
    End Sub
#End Region

#Region " GetOverview"

    ''' <summary>
    ''' Always asks the server. Counts are never cached.
    ''' </summary>
    Public Shared Function GetOverview() As System.Collections.Generic.List(Of ResearchTaskStatus)

        Dim xTmp = ""
        Dim xSource = ResearchTaskXmlCreator.GetOverview
        SimpleInterface.ExecuteProcess(ServerObject.Type.InpResearchTask, xSource, xTmp, 0, False, False)

        GetOverview = ResearchTaskXmlParser.GetOverview(New Common.Data.XML.Manager(xTmp))
    End Function

#End Region

#Region "GetResearchTask"

    ''' <summary>
    ''' Reading ResearchTasks here may trigger the one-time server load. An unknown id returns
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetResearchTask(resTaskId As Long) As ResearchTask

        Dim x As ResearchTask = Nothing

        If ResearchTasks.TryGetValue(resTaskId, x) Then
            GetResearchTask = x
        Else
            GetResearchTask = Nothing
        End If

    End Function

#End Region

#Region "RemovePatent"

    Public Shared Sub RemovePatent(taskId As Long, docId As Long)

        Dim xSource = ResearchTaskXmlCreator.RemovePatent(taskId, docId)
        Dim xTmp = ""
        SimpleInterface.ExecuteProcess(ServerObject.Type.InpResearchTask, xSource, xTmp, 0, False, False)


    End Sub

#End Region

#Region "DeleteResearchTask"

    ''' <summary>
    ''' The server request goes out first. The cache entry is removed only if the cache is already
    ''' loaded, and Dictionary.Remove ignores an id it does not hold.
    ''' </summary>
    Public Shared Sub DeleteResearchTask(taskId As Long)

        Dim xSource = ResearchTaskXmlCreator.DeleteResearchTask(taskId)
        Dim xTmp = ""
        SimpleInterface.ExecuteProcess(ServerObject.Type.InpResearchTask, xSource, xTmp, 0, False, False)

        If _researchTasks IsNot Nothing Then
            _researchTasks.Remove(taskId)
        End If
    End Sub

#End Region

#Region "SetArchive"
    ''' <summary>
    ''' The reply is not read; the cached flag is simply inverted and returned, so a task cached
    ''' with Archive False reports True. If the task is not cached, the request is still sent and
    ''' False is returned.
    ''' </summary>
    Public Shared Function SetArchive(taskId As Long) As Boolean

        Dim xSource = ResearchTaskXmlCreator.SetArchive(taskId)
        Dim xTmp = ""
        SimpleInterface.ExecuteProcess(ServerObject.Type.InpResearchTask, xSource, xTmp, 0, False, False)
        Dim t = GetResearchTask(taskId)
        If t Is Nothing Then
            Return False
        End If
        t.Archive = Not t.Archive
        Return t.Archive
    End Function
#End Region

#Region "Enter"
    ''' <summary>
    ''' Returns the raw reply for the caller to parse.
    ''' </summary>
    Public Shared Function EnterWithResearchTask(taskId As Long) As String

        Return SimpleInterface.GetServerResponse(ServerObject.Type.InpResearchTask, ResearchTaskXmlCreator.Enter(taskId))

    End Function
#End Region

#Region "SetActualMemId"

    ''' <summary>
    ''' Starts a new thread for each call and returns at once. The caller gets no result back, and
    ''' the order in which several calls reach the server is not fixed.
    ''' </summary>
    Public Shared Sub SetActualMemId_Async(taskId As Long, memId As Long)
        Dim worker As New System.Threading.Thread(Sub() ResearchTaskManager.SetActualMemId(taskId, memId)) With {.Name = "ResearchTaskManager::SetActualMemId_Async"}
        worker.Start()
    End Sub

    Private Shared Sub SetActualMemId(taskId As Long, memId As Long)

        Dim xSource = ResearchTaskXmlCreator.SetActualMemId(taskId, memId)
        Dim xTmp = ""
        SimpleInterface.ExecuteProcess(ServerObject.Type.InpResearchTask, xSource, xTmp, 0, False, False)

    End Sub
#End Region

#Region "GetActualMemId"
    ''' <summary>
    ''' Synchronous. The parser returns 0 when the reply holds no lastmemid row.
    ''' </summary>
    Public Shared Function GetActualMemId(taskId As Long) As Long


        Dim xTmp = ""
        Dim xSource = ResearchTaskXmlCreator.GetActualMemId(taskId)
        SimpleInterface.ExecuteProcess(ServerObject.Type.InpResearchTask, xSource, xTmp, 0, False, False)

        Return ResearchTaskXmlParser.GetActualMemId(xTmp)


    End Function
#End Region

End Class

''' <summary>
''' One row of the overview: the count for one task, status and project combination. It is set only
''' in the constructor.
''' </summary>
Public Class ResearchTaskStatus

    Private _resTaskId As Long
    Private _statId As Long
    Private _projectId As Long
    Private _count As Long

    Public Sub New(inResTaskId As Long, inStatId As Long, inProjectId As Long, inCount As Long)

        _resTaskId = inResTaskId
        _statId = inStatId
        _projectId = inProjectId
        _count = inCount

    End Sub

    Public ReadOnly Property ResTaskId As Long
        Get
            Return _resTaskId
        End Get
    End Property

    Public ReadOnly Property StatId As Long
        Get
            Return _statId
        End Get
    End Property

    Public ReadOnly Property ProjectId As Long
        Get
            Return _projectId
        End Get
    End Property

    Public ReadOnly Property Count As Long
        Get
            Return _count
        End Get
    End Property

End Class

End Namespace
