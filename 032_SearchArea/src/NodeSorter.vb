''' <summary>
''' Orders tree nodes whose Tag holds an IPCSelect.IPCItem by comparing the item's ten class parts
''' in turn, C1 through C10, and stopping at the first part that differs. Parts 2, 4, 7 and 9 are
''' compared as integers and the rest as trimmed strings, so a numeric part of 9 sorts before 10,
''' where a text comparison would put "10" first. If either node has no Tag, the two count as equal.
''' A Tag of any other type makes the CType cast throw. As a Comparer(Of TreeNode), it can be given
''' to any sort of tree nodes.
''' </summary>
Public Class NodeSorter
    Inherits Comparer(Of TreeNode)

    Public Overrides Function Compare(ByVal nodeA As TreeNode, ByVal nodeB As TreeNode) As Integer
        Dim res As Integer = 0
        If nodeA.Tag Is Nothing Or nodeB.Tag Is Nothing Then
            Return res
        Else
            Dim itemA As IPCSelect.IPCItem = CType(nodeA.Tag, IPCSelect.IPCItem)
            Dim itemB As IPCSelect.IPCItem = CType(nodeB.Tag, IPCSelect.IPCItem)
            ' compare class parts one after another until they differ
            For level As Integer = 1 To 10
                res = CompareIPCClass(level, itemA, itemB)
                If res <> 0 Then
                    Exit For
                End If
            Next
            Return res
        End If
    End Function

    Private Function CompareIPCClass(ByVal level As Integer, ByVal itm1 As IPCSelect.IPCItem, ByVal itm2 As IPCSelect.IPCItem) As Integer
        If level = 2 Or level = 4 Or level = 7 Or level = 9 Then
            ' numeric parts
            Dim val1 As Integer = -1
            Dim val2 As Integer = -1
            If level = 2 Then
                val1 = itm1.C2
                val2 = itm2.C2
            End If
            If level = 4 Then
                val1 = itm1.C4
                val2 = itm2.C4
            End If
            If level = 7 Then
                val1 = itm1.C7
                val2 = itm2.C7
            End If
            If level = 9 Then
                val1 = itm1.C9
                val2 = itm2.C9
            End If
            Return val1.CompareTo(val2)
        Else
            ' text parts
            Dim str1 As String = ""
            Dim str2 As String = ""
            If level = 1 Then
                str1 = itm1.C1.Trim()
                str2 = itm2.C1.Trim()
            End If
            If level = 3 Then
                str1 = itm1.C3.Trim()
                str2 = itm2.C3.Trim()
            End If
            If level = 5 Then
                str1 = itm1.C5.Trim()
                str2 = itm2.C5.Trim()
            End If
            If level = 6 Then
                str1 = itm1.C6.Trim()
                str2 = itm2.C6.Trim()
            End If
            If level = 8 Then
                str1 = itm1.C8.Trim()
                str2 = itm2.C8.Trim()
            End If
            If level = 10 Then
                str1 = itm1.C10.Trim()
                str2 = itm2.C10.Trim()
            End If
            Return str1.CompareTo(str2)
        End If
    End Function
End Class
