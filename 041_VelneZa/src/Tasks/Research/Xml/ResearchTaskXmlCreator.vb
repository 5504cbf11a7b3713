' Builds the research-task request XML. Each request is an "info" table of one row whose numeric
' action, from 1 to 10, picks the operation, and most parameters sit in that same row under
' resTaskId. Only CreateResearchTask adds further tables. Every call uses a new Manager and
' returns its Source.
Imports Common.Data.XML
Imports VelneZa.Tasks.Research

Namespace Tasks.Research.Xml

Public Class ResearchTaskXmlCreator

    ''' <summary>
    ''' Action 1 with three extra tables. For example, statusIds {3, 4} and an empty docCmtStatusIds
    ''' produce one resTask row, two resTaskStat rows and no document-comment rows. Passing Nothing
    ''' for either list throws at its loop.
    ''' </summary>
    Public Shared Function CreateResearchTask(name As String, projectId As Long, statusIds As System.Collections.Generic.List(Of Long), cmt As String, docCmtStatusIds As System.Collections.Generic.List(Of Long)) As String

        Dim x As New Manager
        x.AddTable("info")
        x.AddNew()
        x.ValNum("action") = 1

        x.AddTable("resTask")
        x.AddNew()
        x.ValStr("name") = name
        x.ValNum("pId") = projectId
        x.ValStr("cmt") = cmt

        x.AddTable("resTaskStat")
        For Each itm In statusIds

            x.AddNew()
            x.ValNum("statId") = itm

        Next

        x.AddTable("resTaskdocCmtStat")
        For Each itm In docCmtStatusIds

            x.AddNew()
            x.ValNum("statId") = itm

        Next

        CreateResearchTask = x.Source

    End Function

    ''' <summary>
    ''' Action 2 links one document to a task with a status, all in the info row.
    ''' </summary>
    Public Shared Function AddPatent(resTaskId As Long, docId As Long, statId As Long) As String

        Dim x As New Manager
        x.AddTable("info")
        x.AddNew()
        x.ValNum("action") = 2
        x.ValNum("resTaskId") = resTaskId
        x.ValNum("docId") = docId
        x.ValNum("statId") = statId

        AddPatent = x.Source

    End Function

    ''' <summary>
    ''' Action 3 with no parameters. ResearchTaskXmlParser.GetResearchTasks reads the reply.
    ''' </summary>
    Public Shared Function GetResearchTasks() As String

        Dim x As New Manager
        x.AddTable("info")
        x.AddNew()
        x.ValNum("action") = 3

        GetResearchTasks = x.Source

    End Function

    Public Shared Function GetOverview() As String

        Dim x As New Manager
        x.AddTable("info")
        x.AddNew()
        x.ValNum("action") = 4

        GetOverview = x.Source

    End Function

    ''' <summary>
    ''' Action 5 undoes AddPatent for one task and document pair.
    ''' </summary>
    Public Shared Function RemovePatent(taskId As Long, docId As Long) As String

        Dim x As New Manager
        x.AddTable("info")
        x.AddNew()
        x.ValNum("action") = 5
        x.ValNum("resTaskId") = taskId
        x.ValNum("docId") = docId

        RemovePatent = x.Source

    End Function

    Public Shared Function DeleteResearchTask(taskId As Long) As String

        Dim x As New Manager
        x.AddTable("info")
        x.AddNew()
        x.ValNum("action") = 6
        x.ValNum("resTaskId") = taskId

        DeleteResearchTask = x.Source

    End Function

    ''' <summary>
    ''' Action 7 sends only the task id, so the request does not say which archive state is wanted.
    ''' </summary>
    Public Shared Function SetArchive(taskId As Long) As String

        Dim x As New Manager
        x.AddTable("info")
        x.AddNew()
        x.ValNum("action") = 7
        x.ValNum("resTaskId") = taskId

        SetArchive = x.Source

    End Function

    Public Shared Function Enter(taskId As Long) As String

        Dim x As New Manager
        x.AddTable("info")
        x.AddNew()
        x.ValNum("action") = 8
        x.ValNum("resTaskId") = taskId

        Enter = x.Source

    End Function

    ''' <summary>
    ''' Action 9 stores a mem id for the task. It is sent from a worker thread by
    ''' SetActualMemId_Async.
    ''' </summary>
    Public Shared Function SetActualMemId(taskId As Long, memId As Long) As String

        Dim x As New Manager
        x.AddTable("info")
        x.AddNew()
        x.ValNum("action") = 9
        x.ValNum("resTaskId") = taskId
        x.ValNum("memId") = memId

        SetActualMemId = x.Source

    End Function
    ''' <summary>
    ''' Action 10. The reply is read by ResearchTaskXmlParser.GetActualMemId.
    ''' </summary>
    Public Shared Function GetActualMemId(taskId As Long) As String

        Dim x As New Manager
        x.AddTable("info")
        x.AddNew()
        x.ValNum("action") = 10
        x.ValNum("resTaskId") = taskId


        GetActualMemId = x.Source

    End Function

End Class
End Namespace
