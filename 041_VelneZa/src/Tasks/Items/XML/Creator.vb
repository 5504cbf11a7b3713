' Builds the request XML for the task-item server calls. Every request starts with an "info" table
' of one row, whose numeric "action" picks the operation, numbered 1 to 9 here. Parameters go
' either into that same row or into further tables with one row per item. In each case values are
' set after AddTable and then AddNew are called. Each function uses its own new Manager and
' returns its Source text, so nothing is shared between calls.
Imports Common.Data.XML
Imports VelneZa.Tasks.Items.XML.Parser

Namespace Tasks.Items.XML
Friend Class Creator

    ''' <summary>
    ''' Action 1. For example, docIds {10, 11} with statId 3 gives one info row (action 1, taskId,
    ''' statid 3) and two docids rows. An empty array adds no docids rows.
    ''' </summary>
    Public Shared Function AddNewSimpleTaskItem(taskId As Long, docIds As Integer(), statId As Long) As String

        Dim x As New Manager
        x.AddTable("info")
        x.AddNew()
        x.ValNum("action") = 1
        x.ValNum("taskId") = taskId
        x.ValNum("statid") = statId

        x.AddTable("docids")
        For Each itm In docIds

            x.AddNew()
            x.ValInt("docId") = itm

        Next

        AddNewSimpleTaskItem = x.Source

    End Function

    ''' <summary>
    ''' The layout matches AddNewSimpleTaskItem exactly, and only the action value 2 sets it apart.
    ''' </summary>
    Public Shared Function ModifySimpleTaskItem(taskId As Long, docIds As Integer(), statId As Long) As String

        Dim x As New Manager
        x.AddTable("info")
        x.AddNew()
        x.ValNum("action") = 2
        x.ValNum("taskId") = taskId
        x.ValNum("statid") = statId

        x.AddTable("docids")
        For Each itm In docIds

            x.AddNew()
            x.ValInt("docId") = itm

        Next

        ModifySimpleTaskItem = x.Source

    End Function

    ''' <summary>
    ''' Action 3. Unlike the other requests, the parameters go into a separate UserTaskItemStat row
    ''' rather than the info row, and the status comment travels as a string.
    ''' </summary>
    Public Shared Function SetUserTaskItemStat(taskId As Long, docId As Long, prjId As Long, statId As Long, statCmt As String) As String

        Dim x As New Manager
        x.AddTable("info")
        x.AddNew()
        x.ValNum("action") = 3

        x.AddTable("UserTaskItemStat")
        x.AddNew()
        x.ValNum("taskId") = taskId
        x.ValNum("docId") = docId
        x.ValNum("prjId") = prjId
        x.ValNum("statId") = statId
        x.ValStr("statCmt") = statCmt

        SetUserTaskItemStat = x.Source

    End Function

    ''' <summary>
    ''' Action 4 with no parameters, so the overview covers whatever the server picks for the
    ''' current session.
    ''' </summary>
    Public Shared Function GetUserTaskItemsOverview() As String

        Dim x As New Manager
        x.AddTable("info")
        x.AddNew()
        x.ValNum("action") = 4

        GetUserTaskItemsOverview = x.Source

    End Function

    ''' <summary>
    ''' Document ids here are Long and written with ValNum into a DocList table, while add and
    ''' modify use Integer ids with ValInt in a docids table.
    ''' </summary>
    Public Shared Function GetTaskItemsFromDoc(taskId As Long, prjId As Long, docIds As Long()) As String
        Dim x As New Manager
        x.AddTable("info")
        x.AddNew()
        x.ValNum("action") = 5
        x.ValNum("taskId") = taskId
        x.ValNum("prjId") = prjId

        x.AddTable("DocList")
        For Each itm In docIds
            x.AddNew()
            x.ValNum("docId") = itm
        Next

        GetTaskItemsFromDoc = x.Source
    End Function

    Public Shared Function GetTaskItemResult(docId As Long) As String
        Dim x As New Manager
        x.AddTable("info")
        x.AddNew()
        x.ValNum("action") = 6
        x.ValNum("docId") = docId

        GetTaskItemResult = x.Source
    End Function

    Public Shared Function GetTaskStatResult(taskId As Long, prjId As Long, taskStat As TaskStat) As String
        Dim x As New Manager
        x.AddTable("info")
        x.AddNew()
        x.ValNum("action") = 7
        x.ValNum("taskId") = taskId

        ' A missing status is sent as statId 0 instead of failing, so callers may pass Nothing.
        If Not taskStat Is Nothing Then
            x.ValNum("statId") = taskStat.ID
        Else
            x.ValNum("statId") = 0
        End If

        x.ValNum("prjId") = prjId


        GetTaskStatResult = x.Source
    End Function

    ''' <summary>
    ''' Action 8 asks for the items of one document within a task and project. All three ids go in
    ''' the info row.
    ''' </summary>
    Public Shared Function GetPatentTaskItems(taskId As Long, prjId As Long, docId As Long) As String

        Dim x As New Manager
        x.AddTable("info")
        x.AddNew()
        x.ValNum("action") = 8
        x.ValNum("docId") = docId
        x.ValNum("taskId") = taskId
        x.ValNum("prjId") = prjId

        GetPatentTaskItems = x.Source

    End Function

    ''' <summary>
    ''' Action 9, sent with task and project ids only.
    ''' </summary>
    Public Shared Function GetOpenPatents(taskId As Long, prjId As Long) As String

        Dim x As New Manager
        x.AddTable("info")
        x.AddNew()
        x.ValNum("action") = 9
        x.ValNum("taskId") = taskId
        x.ValNum("prjId") = prjId

        GetOpenPatents = x.Source

    End Function
End Class
End Namespace
