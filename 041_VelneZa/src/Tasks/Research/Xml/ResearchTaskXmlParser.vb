' Turns research-task reply XML into objects. GetResearchTasks first builds the task dictionary
' from the resTask table. It then attaches users, statuses and document-comment statuses from
' three further tables by matching resTaskid. GetOverview and GetActualMemId each read a single
' table. A missing table simply contributes nothing.
Imports Common.Data.XML
Imports VelneZa.Tasks.Research

Namespace Tasks.Research.Xml

Public Class ResearchTaskXmlParser

    Public Shared Function GetResearchTasks(x As Manager) As System.Collections.Generic.Dictionary(Of Long, ResearchTask)

        Dim ret As New System.Collections.Generic.Dictionary(Of Long, ResearchTask)

        If x.SetTable("resTask") Then

            While x.Next

                ' A resTaskid that appears twice makes Dictionary.Add throw, so the reply must
                ' list each task once.
                ret.Add(x.ValNum("resTaskid"), _
                        New ResearchTask(x.ValNum("resTaskid"),
                                         x.ValStr("name"),
                                         x.ValNum("pId"),
                                         x.ValDate("lMod"),
                                         x.ValNum("lModUsr"),
                                         x.ValDate("crTme"),
                                         x.ValNum("crUsr"),
                                         x.ValStr("cmt"),
                                         x.ValBool("archive")
                                         ))

            End While

        End If

        If x.SetTable("resTaskUsr") Then

            While x.Next

                ' The child tables are read after resTask so this lookup can find the task. Rows
                ' for a task id not listed in resTask are skipped silently.
                If ret.ContainsKey(x.ValNum("resTaskid")) Then

                    ret(x.ValNum("resTaskid")).AddUser(x.ValNum("usrId"))

                End If

            End While

        End If

        If x.SetTable("resTaskStat") Then

            While x.Next

                If ret.ContainsKey(x.ValNum("resTaskid")) Then

                    ret(x.ValNum("resTaskid")).AddStatus(x.ValNum("statId"))

                End If

            End While

        End If

        If x.SetTable("resTaskDocCmtStat") Then

            While x.Next

                If ret.ContainsKey(x.ValNum("resTaskid")) Then

                    ret(x.ValNum("resTaskid")).AddDocCmtStatus(x.ValNum("statId"))

                End If

            End While

        End If

        Return ret

    End Function

    Public Shared Function GetOverview(x As Manager) As System.Collections.Generic.List(Of ResearchTaskStatus)

        Dim ret As New System.Collections.Generic.List(Of ResearchTaskStatus)

        ' Each overview row becomes one ResearchTaskStatus. If the table is missing, an empty list
        ' is returned.
        If x.SetTable("ResTaskItemOverview") Then

            While x.Next

                ret.Add(New ResearchTaskStatus(x.ValNum("resTaskId"), x.ValNum("statId"), x.ValNum("pId"), x.ValNum("cnt")))

            End While

        End If

        Return ret

    End Function

    ''' <summary>
    ''' Unlike the other two parsers, this one takes the raw string and wraps it itself. Only the
    ''' first row is read, and 0 is returned when the table is missing or empty.
    ''' </summary>
    Public Shared Function GetActualMemId(xml As String) As Long
        Dim x As New Manager(xml)

        If x.SetTable("lastmemid") Then

            If x.Next Then
                Return x.ValNum("memid")
            End If

        End If

        Return 0
    End Function

End Class
End Namespace
