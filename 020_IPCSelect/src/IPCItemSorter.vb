''' <summary>
''' Sorts arrays of IPCItem in place with Array.Sort and one of two private comparers. The plain
''' order compares code parts C1 through C10 one by one. The search order first moves items whose
''' short name contains the search text ahead of all others, then uses the plain order inside each
''' group. Parts C11–C15 are never compared, so items that differ only there compare equal, and
''' because Array.Sort is not stable they end up in no guaranteed order.
''' </summary>
Public Class IPCItemSorter
#Region "inner classes"
    Private Class IPCItemComparer
        Inherits System.Collections.Generic.Comparer(Of IPCItem)

        Public Overloads Overrides Function Compare(ByVal x As IPCItem, ByVal y As IPCItem) As Int32
            Return CompareItems(x, y)
        End Function

        Private Function CompareItems(ByVal itm1 As IPCItem, ByVal itm2 As IPCItem) As Int32
            Dim cRes As Int32 = 0
            ' The loop stops at the first part that differs, so a difference in C1 decides the
            ' order before any later part is looked at.
            For i As Integer = 1 To 10
                cRes = CompareIPCClass(i, itm1, itm2)
                If cRes <> 0 Then Exit For
            Next
            Return cRes
        End Function

        Private Function CompareIPCClass(ByVal c As Integer, ByVal itm1 As IPCItem, ByVal itm2 As IPCItem) As Int32
            Dim cRes As Int32 = 0
            If c = 2 Or c = 4 Or c = 7 Or c = 9 Then
                ' compare Int16
                Dim v1 As Integer = -1
                Dim v2 As Integer = -1
                If c = 2 Then v1 = itm1.C2 : v2 = itm2.C2
                If c = 4 Then v1 = itm1.C4 : v2 = itm2.C4
                If c = 7 Then v1 = itm1.C7 : v2 = itm2.C7
                If c = 9 Then v1 = itm1.C9 : v2 = itm2.C9
                ' Numeric parts compare as integers, so an unset -1 sorts before any set value,
                ' including 0.
                Return v1.CompareTo(v2)
            Else
                ' compare string
                Dim v1 As String = ""
                Dim v2 As String = ""
                If c = 1 Then v1 = itm1.C1 : v2 = itm2.C1
                If c = 3 Then v1 = itm1.C3 : v2 = itm2.C3
                If c = 5 Then v1 = itm1.C5 : v2 = itm2.C5
                If c = 6 Then v1 = itm1.C6 : v2 = itm2.C6
                If c = 8 Then v1 = itm1.C8 : v2 = itm2.C8
                If c = 10 Then v1 = itm1.C10 : v2 = itm2.C10
                ' String.CompareTo is culture-sensitive, so string parts, including the "-"
                ' placeholder, are ordered by the current culture's rules.
                Return v1.CompareTo(v2)
            End If
        End Function
    End Class

    Private Class IPCSearchItemComparer
        Inherits System.Collections.Generic.Comparer(Of IPCItem)

        Private m_searchStr As String
        Private m_comparer2 As New IPCItemComparer

        Public Sub New(ByVal searchStr As String)
            ' The search text is lowered once here and compared with lowered short names, which
            ' makes matching case-insensitive; for example, "h01m" matches "H01M 02/26".
            m_searchStr = searchStr.ToLower
        End Sub

        Public Overloads Overrides Function Compare(ByVal x As IPCItem, ByVal y As IPCItem) As Int32
            Return CompareItems(x, y)
        End Function

        Private Function CompareItems(ByVal itm1 As IPCItem, ByVal itm2 As IPCItem) As Int32
            Dim cRes As Int32 = 0
            ' Matching items come first (-1 or 1 across groups), and items in the same group fall
            ' back to the plain part-by-part order.
            If itm1.GetShortName.ToLower.Contains(m_searchStr) Then
                If itm2.GetShortName.ToLower.Contains(m_searchStr) Then
                    Return m_comparer2.Compare(itm1, itm2)
                Else
                    Return -1
                End If
            Else
                If itm2.GetShortName.ToLower.Contains(m_searchStr) Then
                    Return 1
                Else
                    Return m_comparer2.Compare(itm1, itm2)
                End If
            End If
        End Function
    End Class
#End Region

    Public Sub SortIPCList(ByRef ipcList As IPCItem(), ByVal searchStr As String)
        Array.Sort(ipcList, New IPCSearchItemComparer(searchStr))
    End Sub


    Public Sub SortIPCList(ByRef ipcList As IPCItem())
        Array.Sort(ipcList, New IPCItemComparer)
    End Sub
End Class
