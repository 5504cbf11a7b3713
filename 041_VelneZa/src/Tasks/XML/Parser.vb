' Reads task service responses into Task objects and the status table. GetTasks first builds every
' task from InpTask rows, then applies the relation tables by taskid through the Task Add methods,
' so tasks must exist before their relation rows are processed. Relation rows naming an unknown
' task raise a message box for users, groups and comment statuses. Status and folder rows for
' unknown tasks are dropped silently.
Imports Common.Data.XML

Namespace Tasks.XML
Friend Class Parser
    Public Shared Function ParseTask(xml As String) As Task
        Dim x As New Manager(xml)

        If x.SetTable("InpTask") Then
            If x.Next() Then
                ' Only the seven basic columns are read, so type, deadline, priority, status
                ' option and evaluation id keep the constructor defaults of 0 or False.
                Return New Task(x.ValNum("procid"), x.ValNum("taskid"), x.ValStr("text"), x.ValNum("crusr"), x.ValDate("crtme"), x.ValNum("lmodusr"), x.ValDate("lmodtme"))

            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function

    Public Shared Function GetTasks(x As Manager) As Dictionary(Of Long, Task)
        Dim resultlist As New Dictionary(Of Long, Task)
        If x.SetTable("InpTask") Then
            While x.Next()
                ' A duplicate taskid makes Dictionary.Add throw an ArgumentException, which aborts
                ' the whole parse.
                Dim task As New Task(x.ValNum("procid"), x.ValNum("taskid"), x.ValStr("text"), x.ValNum("crusr"), x.ValDate("crtme"), x.ValNum("lmodusr"), x.ValDate("lmodtme"), x.ValNum("type"), x.ValStr("dsc"), x.ValBool("usedefdeadline"), x.ValNum("defdeadline"), x.ValNum("taskstatopt"), x.ValBool("usedefprio"), x.ValNum("defprio"), x.ValNum("evalid"))
                'add task to result set
                resultlist.Add(task.Id, task)

            End While
        End If


        If x.SetTable("InpTaskUsrRel") Then
            While x.Next()
                Dim tid As Long = x.ValNum("taskid")
                If resultlist.ContainsKey(tid) Then
                    resultlist(tid).AddUser(x.ValNum("prjid"), x.ValNum("usrid"))
                Else
                    ' After the message the row is skipped and parsing continues.
                    MsgBox("Critical error! Unknown Task-Id returned from server (InpTaskUsrRel)!")
                End If
            End While
        End If

        If x.SetTable("InpTaskGrpRel") Then
            While x.Next()
                Dim tid As Long = x.ValNum("taskid")
                If resultlist.ContainsKey(tid) Then
                    resultlist(tid).AddGroup(x.ValNum("prjid"), x.ValNum("grpid"))
                Else
                    MsgBox("Critical error! Unknown Task-Id returned from server (InpTaskGrpRel)!")
                End If
            End While
        End If

        If x.SetTable("InpTaskDocCmtStatRel") Then
            While x.Next()
                Dim tid As Long = x.ValNum("taskid")
                If resultlist.ContainsKey(tid) Then
                    resultlist(tid).AddDocCmtStatus(x.ValNum("statid"), x.ValBool("required"))
                Else
                    MsgBox("Critical error! Unknown Task-Id returned from server (InpTaskDocCmtStatRel)!")
                End If
            End While
        End If

        If x.SetTable("InpTaskStatRel") Then
            While x.Next()
                Dim tid As Long = x.ValNum("taskid")
                Dim statid As Long = x.ValNum("statid")
                If resultlist.ContainsKey(tid) Then
                    resultlist(tid).AddStatus(statid)
                End If
            End While
        End If

        If x.SetTable("InpTaskSgtRel") Then
            While x.Next()
                Dim tid As Long = x.ValNum("taskid")
                Dim sgtid As Long = x.ValNum("sgtid")
                If resultlist.ContainsKey(tid) Then
                    'Add Sgt to SegmentGroupId
                    resultlist(tid).AddFolderId(sgtid)
                End If
            End While
        End If

        Return resultlist
    End Function

    ''' <summary>
    ''' A missing table gives an empty dictionary, so later id lookups return Nothing rather than
    ''' throw.
    ''' </summary>
    Public Shared Function ParseTaskStatList(x As Manager) As Dictionary(Of Long, TaskStat)
        Dim resultlist As New Dictionary(Of Long, TaskStat)
        If x.SetTable("InpTaskStat") Then
            While x.Next()
                ' The icon text is decoded from base64, so malformed icon text throws a
                ' FormatException. A repeated statid makes Add throw.
                resultlist.Add(x.ValNum("statid"), New TaskStat(x.ValNum("statid"), x.ValStr("text"), Convert.FromBase64String(x.ValStr("ico")), x.ValBool("isfinish"), x.ValNum("type"), x.ValStr("color"), x.ValNum("value")))
            End While
        End If

        Return resultlist
    End Function
End Class
End Namespace
