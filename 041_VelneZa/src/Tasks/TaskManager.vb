' Keeps all tasks in a shared dictionary keyed by task id. InitOnLogin fills it from the login
' response, or GetTaskList fills it lazily on first use. AddNewTask and DeleteTask update that
' cache after their server calls and use _tasks directly, so one of the loaders must have run
' before them.
Imports System.ServiceModel
Imports System.Data.SqlClient
Imports VelneZa.Tasks.XML
Imports Common.Data.XML

Namespace Tasks

    Public Class TaskManager
        Private Shared _tasks As Dictionary(Of Long, Task) = Nothing
        Public Shared ActiveTask As BaseTask

        Public Shared Function GetTaskList() As Dictionary(Of Long, Task)
            ' Loads only once; later calls return the same cached dictionary without asking the
            ' server again.
            If _tasks Is Nothing Then
                Dim tmpXml As String = SimpleInterface.GetServerResponse(ServerObject.Type.InpTask, XML.Creator.GetTasks())
                _tasks = XML.Parser.GetTasks(New Manager(tmpXml))
            End If

            Return _tasks
        End Function

        Public Shared Function GetTask(taskId As Long) As Task
            GetTaskList()

            If _tasks.ContainsKey(taskId) Then
                Return _tasks(taskId)
            Else
                Return Nothing
            End If
        End Function

        Public Shared Sub InitOnLogin(ByVal x As Manager)
            _tasks = Parser.GetTasks(x)
        End Sub

        Public Shared Function AddNewTask(processId As Long, name As String) As Task
            ' The task is created with default settings, and ParseTask fills only its basic
            ' fields.
            Dim newTask As Task = Parser.ParseTask(SimpleInterface.GetServerResponse(ServerObject.Type.InpTask, XML.Creator.AddNewTask(processId, name, 0, "", False, 0, False, 0, 0, 0)))

            If Not newTask Is Nothing Then
                ' If the returned id is already in the cache, Add throws.
                _tasks.Add(newTask.Id, newTask)
            End If

            Return newTask
        End Function

        ''' <summary>
        ''' The cached entry is removed only when the call succeeds and errCode is 0; otherwise the
        ''' result is False.
        ''' </summary>
        Public Shared Function DeleteTask(taskId As Long) As Boolean
            Dim errMsg As String = ""
            Dim errCode As Integer = 0
            If Not SimpleInterface.ExecuteProcess(ServerObject.Type.InpTask, XML.Creator.DeleteTask(taskId), errMsg, errCode, False, False) OrElse errCode <> 0 Then Return False
            _tasks.Remove(taskId)
            Return True
        End Function
    End Class

End Namespace
