' Builds request XML strings for the task service. Every request starts with an info table whose
' action value selects the operation: 1 in AddNewTask, 2 in CreateEditTaskXml, 3 in DeleteTask and
' 4 in GetTasks. Data tables follow, and each function returns the Manager's Source text. The Task
' table carries the same column names in the add and edit requests.
Imports Common.Data.XML

Namespace Tasks.XML
Friend Class Creator

    Public Shared Function AddNewTask(processId As Long, name As String, type As Long, dsc As String, _
                                      usePriority As Boolean, priority As Long, useDeadLine As Boolean, deadLine As Long, _
                                      taskStatOpt As Long, evalId As Long) As String
        Dim x As New Manager()

        x.AddTable("info")
        ' AddNew opens a row in the current table, and the Val setters that follow fill that row.
        x.AddNew()
        x.ValNum("action") = 1

        x.AddTable("Task")
        x.AddNew()
        x.ValNum("procId") = processId
        x.ValStr("name") = name
        x.ValNum("type") = type
        x.ValStr("dsc") = dsc
        x.ValNum("defPrio") = priority
        x.ValBool("useDefPrio") = usePriority
        x.ValNum("defDeadline") = deadLine
        x.ValBool("useDefDeadline") = useDeadLine
        x.ValNum("taskStatOpt") = taskStatOpt
        x.ValNum("evalId") = evalId

        Return x.Source
    End Function

    Public Shared Function CreateEditTaskXml(task As Task, name As String, type As Long, desc As String, _
                                             priority As Long, usePriority As Boolean, deadline As Long, useDeadline As Boolean, _
                                             taskStatusOption As TaskStatusOption, evalId As Long, _
                                             tarUser As Dictionary(Of Long, List(Of Long)), tarGrps As Dictionary(Of Long, List(Of Long)), _
                                             docCmtStatus As Dictionary(Of Long, Boolean), statList As List(Of Long), inFolderIds As List(Of Long)) As String

        'create xml
        Dim x As New Manager()
        x.AddTable("info")
        x.AddNew()
        x.ValNum("action") = 2
        ' The edited task is named once in the info row and repeated in every relation row below.
        x.ValNum("taskId") = task.Id

        'task
        x.AddTable("Task")
        x.AddNew()
        x.ValStr("name") = name
        x.ValNum("type") = type
        x.ValStr("dsc") = desc
        x.ValNum("defPrio") = priority
        x.ValBool("useDefPrio") = usePriority
        x.ValNum("defDeadline") = deadline
        x.ValBool("useDefDeadline") = useDeadline
        ' The TaskStatusOption value is written as its underlying number.
        x.ValNum("taskStatOpt") = taskStatusOption
        x.ValNum("evalId") = evalId

        'users
        x.AddTable("TaskUsrRel")
        For Each pid As Long In tarUser.Keys
            For Each usr As Long In tarUser(pid)
                x.AddNew()
                x.ValNum("taskId") = task.Id
                x.ValNum("pId") = pid
                x.ValNum("usrId") = usr
            Next
        Next

        'groups
        x.AddTable("TaskGrpRel")
        For Each pid As Long In tarGrps.Keys
            For Each grp As Long In tarGrps(pid)
                x.AddNew()
                x.ValNum("taskId") = task.Id
                x.ValNum("pId") = pid
                x.ValNum("grpId") = grp
            Next
        Next

        'comment document status
        x.AddTable("TaskDocCmtStatRel")
        For Each statid As Long In docCmtStatus.Keys
            x.AddNew()
            x.ValNum("taskId") = task.Id
            x.ValNum("statId") = statid
            x.ValBool("required") = docCmtStatus(statid)
        Next

        'segments
        x.AddTable("TaskSgtRel")
        ' Folder ids travel as sgtId in TaskSgtRel. The parser reads the same data back from
        ' InpTaskSgtRel.
        For Each sgtid As Long In inFolderIds
            x.AddNew()
            x.ValNum("taskId") = task.Id
            x.ValNum("sgtId") = sgtid
        Next

        x.AddTable("TaskStatRel")
        ' The status list is sent as plain ids without flags, unlike TaskDocCmtStatRel.
        For Each statid As Long In statList
            x.AddNew()
            x.ValNum("taskId") = task.Id
            x.ValNum("statId") = statid
        Next

        Return x.Source
    End Function

    Public Shared Function DeleteTask(taskId As Long) As String
        Dim x As New Manager()
        x.AddTable("info")
        x.AddNew()
        x.ValNum("action") = 3
        x.ValNum("taskId") = taskId
        Return x.Source
    End Function

    Public Shared Function GetTasks() As String
        Dim x As New Manager()
        x.AddTable("info")
        x.AddNew()
        ' Listing needs only the action row; Parser.GetTasks reads the response.
        x.ValNum("action") = 4
        Return x.Source
    End Function

End Class
End Namespace
