' Client calls for task items. Each method has Creator build a request XML and sends it to the
' server type InpTaskItems through SimpleInterface. The reply is then handled in one of three
' ways: it is dropped, it is turned into objects by Parser, or it is returned as a raw string for
' the caller to read. Nothing is cached between calls. TaskItemResult holds one task id and status
' id pair from a parsed reply.
Imports VelneZa.Tasks.Items.XML
Imports VelneZa.Tasks.Items.XML.Parser

Namespace Tasks.Items
Public Class ItemManager

#Region "AddNewTaskItem"
    ''' <summary>
    ''' Sends action 1 with one docids row per document. The reply left in xTmp is never read, so
    ''' the caller gets no confirmation or error data back.
    ''' </summary>
    Public Shared Sub AddNewSimpleTaskItem(taskId As Long, docIds As Integer(), statId As Long)
        Dim xSource = Creator.AddNewSimpleTaskItem(taskId, docIds, statId)
        Dim xTmp = ""
        SimpleInterface.ExecuteProcess(ServerObject.Type.InpTaskItems, xSource, xTmp, 0, False, False)


    End Sub
#End Region

#Region "ModifySimpleTaskItem"
    ''' <summary>
    ''' Sends the same layout as the add call but with action 2, so the server can tell add from
    ''' modify only by that action value.
    ''' </summary>
    Public Shared Sub ModifySimpleTaskItem(taskId As Long, docIds As Integer(), statId As Long)
        Dim xSource = Creator.ModifySimpleTaskItem(taskId, docIds, statId)
        Dim xTmp = ""
        SimpleInterface.ExecuteProcess(ServerObject.Type.InpTaskItems, xSource, xTmp, 0, False, False)

    End Sub
#End Region

#Region "SetUserTaskItemStat"
    ''' <summary>
    ''' This is the only writing call here whose reply is used: after ExecuteProcess fills xTmp,
    ''' ParseSetUserTaskItemStat turns it into a RelationResult.
    ''' </summary>
    Public Shared Function SetUserTaskItemStat(taskId As Long, docId As Long, prjId As Long, statId As Long, statCmt As String) As RelationResult

        Dim xTmp = ""
        Dim xSource = Creator.SetUserTaskItemStat(taskId, docId, prjId, statId, statCmt)
        SimpleInterface.ExecuteProcess(ServerObject.Type.InpTaskItems, xSource, xTmp, 0, False, False)

        Return ParseSetUserTaskItemStat(xTmp)

    End Function
#End Region

#Region "GetUserTaskItemsOverview"
    ''' <summary>
    ''' Takes no input because the request carries only action 4; the reply goes straight into the
    ''' Parser overview list.
    ''' </summary>
    Public Shared Function GetUserTaskItemsOverview() As System.Collections.Generic.List(Of TaskProjectStatus)
        Return Parser.GetUserTaskItemsOverview(SimpleInterface.GetServerResponse(ServerObject.Type.InpTaskItems, Creator.GetUserTaskItemsOverview()))
    End Function
#End Region

#Region "GetTaskItemsFromDoc"
    ''' <summary>
    ''' Returns the raw reply XML unparsed, so the caller must read it.
    ''' </summary>
    Public Shared Function GetTaskItemsFromDocStr(taskId As Long, prjId As Long, docIds As Long()) As String
        Return SimpleInterface.GetServerResponse(ServerObject.Type.InpTaskItems, Creator.GetTaskItemsFromDoc(taskId, prjId, docIds))
    End Function
#End Region

#Region "GetTaskItemResult"
    ''' <summary>
    ''' The reply for one document id is parsed into a list of TaskItemResult pairs.
    ''' </summary>
    Public Shared Function GetTaskItemResult(docId As Long) As System.Collections.Generic.List(Of TaskItemResult)
        Return Parser.ParseTaskItemResult(SimpleInterface.GetServerResponse(ServerObject.Type.InpTaskItems, Creator.GetTaskItemResult(docId)))
    End Function
#End Region

#Region "GetTaskStatResult"
    ''' <summary>
    ''' A Nothing taskStat is allowed, because Creator then sends stat id 0. The reply comes back
    ''' unparsed.
    ''' </summary>
    Public Shared Function GetTaskStatResult(taskId As Long, prjId As Long, taskStat As TaskStat) As String
        Return SimpleInterface.GetServerResponse(ServerObject.Type.InpTaskItems, Creator.GetTaskStatResult(taskId, prjId, taskStat))
    End Function
#End Region

#Region "GetCurrentTaskItem"
    ''' <summary>
    ''' The reply string is wrapped in an XML Manager before ParseUsrTaskItem builds a single Model
    ''' from it.
    ''' </summary>
    Public Shared Function GetPatentUserTaskItem(taskId As Long, prjId As Long, docId As Long) As Model
        Return ParseUsrTaskItem(New Common.Data.XML.Manager(SimpleInterface.GetServerResponse(ServerObject.Type.InpTaskItems, Creator.GetPatentTaskItems(taskId, prjId, docId))))
    End Function
#End Region

#Region "GetOpenPatents"
    Public Shared Function GetOpenPatents(taskId As Long, prjId As Long) As String
        Return SimpleInterface.GetServerResponse(ServerObject.Type.InpTaskItems, Creator.GetOpenPatents(taskId, prjId))
    End Function
#End Region
End Class

''' <summary>
''' Set once in the constructor and read-only after that.
''' </summary>
Public Class TaskItemResult
    Private _taskId As Long
    Private _statId As Long

    Public ReadOnly Property StatId As Long
        Get
            Return _statId
        End Get
    End Property

    Public ReadOnly Property TaskId As Long
        Get
            Return _taskId
        End Get
    End Property

    Public Sub New(inTaskId As Long, inStatId As Long)
        _taskId = inTaskId
        _statId = inStatId
    End Sub
End Class
End Namespace
