' Holds one task's settings and its relations to users, groups, comment-required statuses and
' folders, keyed by project or status id. Tasks.XML.Parser builds it through the constructor and
' the Add methods, which drop duplicate entries. Edit sends the whole new state to the server via
' Creator.CreateEditTaskXml and SimpleInterface.ExecuteProcess. Only after that succeeds does it
' overwrite the local fields and rebuild every relation set from the arguments. Tasks sort by Name
' through CompareTo.
Imports VelneZa.Tasks.XML

Namespace Tasks
Public Class Task : Inherits BaseTask : Implements IComparable(Of Task)
    Private _processId As Long
    Private _taskActionType As TaskActionType

    Private _useDeadline As Boolean
    Private _deadline As Long
    Private _taskStatusOption As TaskStatusOption

    Private _usePriority As Boolean
    Private _priority As Long

    ''' <summary>
    ''' Maps a project id to the user ids assigned in that project. _groups has the same shape for
    ''' group ids.
    ''' </summary>
    Private _users As New Dictionary(Of Long, List(Of Long))
    Private _groups As New Dictionary(Of Long, List(Of Long))
    ''' <summary>
    ''' Maps a status id to a required flag.
    ''' </summary>
    Private _docCmtStatus As New Dictionary(Of Long, Boolean)
    Private _projectList As New Dictionary(Of Long, Projects.Model)
    ''' <summary>
    ''' Folder ids, sent and read as sgtId in the TaskSgtRel and InpTaskSgtRel tables.
    ''' </summary>
    Private _folders As New List(Of Long)

    Private _advancedEvaluationId As Long

    Public Sub New(inProcessId As Long, inId As Long, inName As String, inCreationUserId As Long, inCreationTime As Date, inLastModifiedUserId As Long, inLastModifiedTime As Date, Optional ByVal inType As TaskActionType = 0, Optional ByVal inDescription As String = "", Optional ByVal inUseDeadline As Boolean = False, Optional ByVal inDeadline As Long = 0, Optional ByVal inTaskStatusOption As TaskStatusOption = 0, Optional ByVal inUsePriority As Boolean = False, Optional ByVal inPriority As Long = 0, Optional ByVal inEvalId As Long = 0)
        MyBase.New(BaseTask.TaskType.Task, inId, inName, inLastModifiedTime, inLastModifiedUserId, inCreationTime, inCreationUserId, inDescription)

        _processId = inProcessId
        _taskActionType = inType
        _useDeadline = inUseDeadline
        ' A deadline is kept only when it is in use, so passing inUseDeadline False with
        ' inDeadline 5 still stores 0.
        If _useDeadline Then
            _deadline = inDeadline
        Else
            _deadline = 0
        End If
        _taskStatusOption = inTaskStatusOption
        _usePriority = inUsePriority
        _priority = inPriority
        _advancedEvaluationId = inEvalId
    End Sub

    Public ReadOnly Property ProcessId() As Long
        Get
            Return _processId
        End Get
    End Property

    Public ReadOnly Property TaskActionType As TaskActionType
        Get
            Return _taskActionType
        End Get
    End Property

    Public Function HasType(ByVal t As TaskActionType) As Boolean
        ' Bitwise flag test: every bit of t must be set in the stored value. With a stored 5 and t
        ' = 4, 5 And 4 = 4 gives True; with t = 2, 5 And 2 = 0 gives False. A t of 0 always gives
        ' True.
        Return ((TaskActionType And t) = t)
    End Function

    Public Function HasAdvancedEvaluation() As Boolean
        Return HasType(TaskActionType.AdvanceEvaluate)
    End Function

    Public Function HasSimpleEvaluation() As Boolean
        Return HasType(TaskActionType.Evaluate)
    End Function

    Public ReadOnly Property UseDeadline As Boolean
        Get
            Return _useDeadline
        End Get
    End Property

    Public ReadOnly Property Deadline As Long
        Get
            Return _deadline
        End Get
    End Property

    Public ReadOnly Property TaskStatusOption As TaskStatusOption
        Get
            Return _taskStatusOption
        End Get
    End Property

    Public ReadOnly Property UsePriority As Boolean
        Get
            Return _usePriority
        End Get
    End Property

    Public ReadOnly Property Priority As Long
        Get
            Return _priority
        End Get
    End Property

    Public ReadOnly Property ProjectList() As Dictionary(Of Long, Projects.Model)
        Get
            Return _projectList
        End Get
    End Property

    ''' <summary>
    ''' The collection properties hand out the live dictionaries and list, so callers that change
    ''' them change the task itself without any server call.
    ''' </summary>
    Public ReadOnly Property Users() As Dictionary(Of Long, List(Of Long))
        Get
            Return _users
        End Get
    End Property

    Public ReadOnly Property Groups() As Dictionary(Of Long, List(Of Long))
        Get
            Return _groups
        End Get
    End Property

    Public ReadOnly Property DocCmtStatus() As Dictionary(Of Long, Boolean)
        Get
            Return _docCmtStatus
        End Get
    End Property

    Public ReadOnly Property AdvancedEvaluationId() As Long
        Get
            Return _advancedEvaluationId
        End Get
    End Property

    Public ReadOnly Property Folders() As List(Of Long)
        Get
            Return _folders
        End Get
    End Property

    Public Sub AddUser(projectId As Long, userId As Long)
        ' The first user for a project creates that project's list. A user already listed for that
        ' project is skipped, but the same user may appear under several projects.
        If _users.ContainsKey(projectId) Then
            If Not _users(projectId).Contains(userId) Then
                _users(projectId).Add(userId)
            End If
        Else
            _users.Add(projectId, New List(Of Long))
            _users(projectId).Add(userId)
        End If

    End Sub

    Public Sub AddGroup(projectId As Long, groupId As Long)
        If _groups.ContainsKey(projectId) Then
            If Not _groups(projectId).Contains(groupId) Then
                _groups(projectId).Add(groupId)
            End If
        Else
            _groups.Add(projectId, New List(Of Long))
            _groups(projectId).Add(groupId)
        End If

    End Sub

    Public Sub AddDocCmtStatus(statusId As Long, required As Boolean)
        If Not _docCmtStatus.ContainsKey(statusId) Then
            _docCmtStatus.Add(statusId, required)
        End If

    End Sub

    Public Sub AddFolderId(sgtId As Long)
        ' Duplicates are skipped, so each folder id appears once.
        If Not _folders.Contains(sgtId) Then
            _folders.Add(sgtId)
        End If
    End Sub

    Public Function Edit(inName As String, inType As TaskActionType, inDescription As String, inUseDeadline As Boolean, _
                         inDeadline As Long, inTarUser As Dictionary(Of Long, List(Of Long)), inTarGrps As Dictionary(Of Long, List(Of Long)), _
                         inTaskStatusOption As TaskStatusOption, inUsePriority As Boolean, inPriority As Long, inDocCmtStatus As Dictionary(Of Long, Boolean), _
                         inTaskStatList As List(Of Long), inEvalId As Long, inFolderIds As List(Of Long)) As Boolean
        'create xml
        Dim editXml As String = XML.Creator.CreateEditTaskXml(Me, inName, inType, inDescription, _
                                                          inPriority, inUsePriority, inDeadline, inUseDeadline, inTaskStatusOption, inEvalId, _
                                                          inTarUser, inTarGrps, inDocCmtStatus, inTaskStatList, inFolderIds)

        'make request
        Dim errMsg As String = ""
        Dim errCode As Integer = 0
        ' The local copy below is updated only when the call succeeds and errCode is 0; otherwise
        ' the result is False.
        If Not SimpleInterface.ExecuteProcess(ServerObject.Type.InpTask, editXml, errMsg, errCode, False, False) OrElse errCode <> 0 Then Return False

        'apply changes
        _name = inName
        ' _name and _cmt are BaseTask fields written directly here.
        _taskActionType = inType
        _cmt = inDescription
        _useDeadline = inUseDeadline
        _deadline = inDeadline
        _taskStatusOption = inTaskStatusOption
        _usePriority = inUsePriority
        _priority = inPriority
        _advancedEvaluationId = inEvalId

        'clean up
        Users.Clear()
        Groups.Clear()
        Status.Clear()
        DocCmtStatus.Clear()
        Folders.Clear()

        'fill back with data
        For Each tar As Long In inTarUser.Keys
            ' Refilling goes through AddUser and AddGroup, so duplicate ids in the arguments
            ' collapse to one entry per project.
            For Each uid In inTarUser(tar)
                Me.AddUser(tar, uid)
            Next
        Next

        For Each tar As Long In inTarGrps.Keys
            For Each gid As Long In inTarGrps(tar)
                Me.AddGroup(tar, gid)
            Next
        Next

        ' Dictionary keys are unique, and the sets were just cleared, so each status gets exactly
        ' the passed flag.
        For Each stat As Long In inDocCmtStatus.Keys
            AddDocCmtStatus(stat, inDocCmtStatus(stat))
        Next

        For Each s As Long In inTaskStatList
            AddStatus(s)
        Next

        For Each sgtId In inFolderIds
            ' Folders.Add is called directly rather than AddFolderId, so a duplicate id in
            ' inFolderIds is stored twice.
            Me.Folders.Add(sgtId)
        Next

        Return True
    End Function

    Public Function CompareTo(ByVal other As Task) As Integer Implements IComparable(Of Task).CompareTo
        ' String.Compare here is case-sensitive and culture-aware, and a Nothing name sorts before
        ' any other name.
        Return String.Compare(Me.Name, other.Name)
    End Function
End Class
End Namespace
