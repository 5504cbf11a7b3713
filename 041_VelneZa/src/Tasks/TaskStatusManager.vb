' Holds the status table set by InitOnLogin. The id lookup returns Nothing for an unknown id but
' throws if called before InitOnLogin. The parameterless overload returns the live dictionary.
Namespace Tasks
Public Class TaskStatusManager
    Private Shared _taskStatus As Dictionary(Of Long, TaskStat) = Nothing

    Public Shared Sub InitOnLogin(x As Common.Data.XML.Manager)
        _taskStatus = XML.Parser.ParseTaskStatList(x)
    End Sub

    Public Shared Function GetTaskStatus() As Dictionary(Of Long, TaskStat)
        Return _taskStatus
    End Function

    Public Shared Function GetTaskStatus(statId As Long) As TaskStat
        If _taskStatus.ContainsKey(statId) Then
            Return _taskStatus(statId)
        Else
            Return Nothing
        End If
    End Function
End Class
End Namespace
