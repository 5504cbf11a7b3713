Namespace Tasks
''' <summary>
''' Read-only count of items for one task, project and status, filled from TaskItemOverview rows.
''' </summary>
Public Class TaskProjectStatus
    Implements IComparable

    Private _taskId As Long
    Private _prjId As Long
    Private _statId As Long
    Private _count As Long

    Public Sub New(inTaskId As Long, inPrjId As Long, inStatId As Long, count As Long)
        _taskId = inTaskId
        _prjId = inPrjId
        _statId = inStatId
        _count = count
    End Sub

    Public ReadOnly Property TaskId As Long
        Get
            Return _taskId
        End Get
    End Property

    Public ReadOnly Property PrjId As Long
        Get
            Return _prjId
        End Get
    End Property

    Public ReadOnly Property StatId As Long
        Get
            Return _statId
        End Get
    End Property

    Public ReadOnly Property Count As Long
        Get
            Return _count
        End Get
    End Property

    ''' <summary>
    ''' Sorts by StatId in descending order: a higher StatId returns -1 and comes first. Equal ids
    ''' return 0. obj must be a TaskProjectStatus, otherwise TryCast yields Nothing and the
    ''' member access throws.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        If (TryCast(obj, TaskProjectStatus)).StatId < StatId Then
            Return -1
        ElseIf (TryCast(obj, TaskProjectStatus)).StatId > StatId Then
            Return 1
        Else
            Return 0
        End If
    End Function
End Class
End Namespace
