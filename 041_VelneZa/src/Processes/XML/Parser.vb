' Turns server XML replies into process models. GetProcesses builds the process dictionary from
' the "InpProcess" rows and then attaches admin users from "InpProcessAdminRel". Last, it links
' every task from TaskManager to its process by ProcessId. ParseNewProcess reads back the single
' process that a create request returns.
Namespace Processes.XML
    Public Class Parser


        Public Shared Function GetProcesses(ByVal x As Common.Data.XML.Manager) As Dictionary(Of Long, Model)
            Dim processes As New Dictionary(Of Long, Model)

            If x.SetTable("InpProcess") Then
                While x.Next
                    ' The process id is the key, so a reply with the same procid twice makes
                    ' Dictionary.Add throw.
                    processes.Add(x.ValNum("procid"), _
                                  New Model(x.ValNum("procid"), x.ValStr("text")))
                End While
            End If

            If x.SetTable("InpProcessAdminRel") Then
                While x.Next
                    Dim process As Model = Nothing
                    ' Admin rows that name an unknown process are skipped instead of raising an
                    ' error.
                    If processes.TryGetValue(x.ValNum("procid"), process) Then
                        process.AdminUserIds.Add(x.ValNum("usrid"))
                    End If
                End While
            End If

            Dim taskList = Tasks.TaskManager.GetTaskList
            For Each task In taskList.Values
                ' Every task's ProcessId must be a key parsed above, because the indexer throws
                ' KeyNotFoundException for any other id.
                processes(task.ProcessId).Tasks.Add(task.Id, task)
            Next

            Return processes
        End Function

        Public Shared Function ParseNewProcess(ByVal xml As String) As Model
            Dim x As New Common.Data.XML.Manager(xml)
            ' The SetTable result is not checked; when the Process table is missing, x.Next is
            ' expected to report no row, and Nothing is returned.
            x.SetTable("Process")
            If x.Next Then
                Return New Model(x.ValNum("id"), x.ValStr("name"))
            Else
                Return Nothing
            End If
        End Function

    End Class
End Namespace
