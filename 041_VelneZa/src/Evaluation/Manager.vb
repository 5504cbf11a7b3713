' Routes each evaluation call to DocCmtOld when User.Login.StartMode is Regular and to DocCmt
' otherwise, so callers need not know which server object is in use. GetStatusDict also filters
' the status list down to the statuses available in the current context and returns them ordered
' by value. The start mode is read again on every call, not stored.
Imports System.Drawing

Namespace Evaluation
    Public Class Manager

        Private Sub New()
        End Sub
        ''' <summary>
        ''' Example: three statuses with values 30, 10 and 20 that all pass the filter are inserted,
        ''' keyed by Id, in the order 10, 20, 30.
        ''' </summary>
        Public Shared Function GetStatusDict() As Generic.Dictionary(Of Integer, Status.Model)
            Return FilterAndSortAvailableDocCommentStatusDict(GetStatusList())
        End Function
        Public Shared Function GetStatusList() As Status.Model()
            ' In Regular mode the array comes from a new server call. Otherwise it is copied from
            ' DocCmt's cached dictionary, which loads on its first use.
            If User.Login.StartMode = User.InavStartType.Regular Then
                Return DocCmtOld.GetStatusList
            Else
                Return (DocCmt.GetStatusList).Values.ToArray
            End If
        End Function
        Private Shared Function FilterAndSortAvailableDocCommentStatusDict(ByVal inStatusArr As Status.Model()) As Generic.Dictionary(Of Integer, Status.Model)
            '2020 refactored problem - встановлення доступного списку статусів до документу
            Dim info As New Generic.List(Of Status.Model)
            For Each stat As Status.Model In inStatusArr
                Dim avail As Boolean = False
                ' In Regular mode a status's own permission decides alone: any Pms above read, by
                ' enum order, makes it available.
                If User.Login.StartMode = User.InavStartType.Regular Then
                    If stat.Pms > Status.DocCmtStatPmsType.read Then avail = True
                Else
                    ' Otherwise the active task decides. A Task holds allowed status ids as
                    ' dictionary keys and a ResearchTask holds them in a collection. With no
                    ' active task, or a task of another type, avail stays False and no status is
                    ' available.
                    If Tasks.TaskManager.ActiveTask IsNot Nothing AndAlso Tasks.TaskManager.ActiveTask.Type = Tasks.BaseTask.TaskType.Task Then
                        If DirectCast(Tasks.TaskManager.ActiveTask, Tasks.Task).DocCmtStatus.ContainsKey(stat.Id) Then
                            avail = True
                        End If
                    ElseIf Tasks.TaskManager.ActiveTask IsNot Nothing AndAlso Tasks.TaskManager.ActiveTask.Type = Tasks.BaseTask.TaskType.ResearchTask Then
                        If DirectCast(Tasks.TaskManager.ActiveTask, Tasks.Research.ResearchTask).DocCmtStatus.Contains(stat.Id) Then
                            avail = True
                        End If
                    End If
                End If
                If avail Then info.Add(stat)
            Next
            ' The sort key is looked up by the string "_value", so it must match the name of the
            ' public field in Status.Model.
            Dim sortStats As New Common.Collections.SortedObjectList(info, "_value", Common.Collections.SortedObjectList.AttributeType.field)
            Dim res As New Generic.Dictionary(Of Integer, Status.Model)
            ' The loop walks the sorted list from First and stops when Next returns Nothing.
            Dim statusItem As Status.Model = sortStats.First
            While statusItem IsNot Nothing
                ' Add throws if two available statuses share an Id.
                res.Add(statusItem.Id, statusItem)
                statusItem = sortStats.Next
            End While
            Return res
        End Function
        ''' <summary>
        ''' Only the DocCmt branch also adds the new status to a local cache.
        ''' </summary>
        Public Shared Function AddDocCmtStat(ByVal name As String, ByVal value As Int64, ByVal icon As Bitmap) As Status.Model
            If User.Login.StartMode = User.InavStartType.Regular Then
                Return DocCmtOld.AddDocCmtStat(name, value, icon)
            Else
                Return DocCmt.AddDocCmtStat(name, value, icon)
            End If
        End Function
        Public Shared Function GetComments(ByVal memId As Int64) As Generic.List(Of Model)
            If User.Login.StartMode = User.InavStartType.Regular Then
                Return DocCmtOld.GetComments(memId)
            Else
                Return DocCmt.GetComments(memId)
            End If
        End Function
        Public Shared Function GetComments(ByVal memId As Int64, ByRef statList As Generic.Dictionary(Of Integer, Status.Model)) As Generic.List(Of Model)
            If User.Login.StartMode = User.InavStartType.Regular Then
                Return DocCmtOld.GetComments(memId, statList)
            Else
                Return DocCmt.GetComments(memId, statList)
            End If
        End Function
        Public Shared Function AddDocCmt(ByVal docId As Int64, ByVal memId As Int64, ByVal status As Status.Model, ByVal cmt As String) As Model
            If User.Login.StartMode = User.InavStartType.Regular Then
                Return DocCmtOld.AddDocCmt(docId, memId, status, cmt)
            Else
                Return DocCmt.AddDocCmt(docId, memId, status, cmt)
            End If
        End Function
        Public Shared Function GetUserListForSearch() As User.Model()
            If User.Login.StartMode = User.InavStartType.Regular Then
                Return DocCmtOld.GetAllUsrInGroup
            Else
                Return DocCmt.GetAllUserInActPrj()
            End If
        End Function

    End Class
End Namespace
