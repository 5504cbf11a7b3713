''' <summary>
''' Holds each assignee's display data (name, color, counts) and a comparer that orders assignees by
''' countTotal, largest first.
''' </summary>
Public Class Assignees
    Public disabled As Boolean
    Public Name As String
    Public color As Color
    Public count As Int16
    Public countTotal As Int16
End Class

Public Class AssigneesComparer
    Implements IComparer(Of Assignees)
    ''' <summary>
    ''' Returns -1 when x has the larger countTotal, so List.Sort puts bigger totals first; ties
    ''' return 0.
    ''' </summary>
    Public Function Compare(ByVal x As Assignees, ByVal y As Assignees) As Integer Implements System.Collections.Generic.IComparer(Of Assignees).Compare
        If x.countTotal > y.countTotal Then
            Return -1
        ElseIf y.countTotal > x.countTotal Then
            Return 1
        End If
        Return 0
    End Function
End Class
