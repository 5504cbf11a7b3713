' Keeps a process-wide cache of distinct values per field id, used as autocomplete suggestions.
' The cache is loaded from InAdditionalField on the first GetItemList call, and all access goes
' through one lock. AddItems and DeleteVal expect that load to have happened.
Imports VelneZa


Namespace AdditionalFields
Public Class AutoComplete

    ''' <summary>
    ''' Maps field id to its list of known values. It stays Nothing until GetItemList first runs.
    ''' </summary>
    Private Shared _itmLst As Dictionary(Of Long, List(Of String)) = Nothing

    Private Shared ReadOnly _itmLstLock As New Object()

    Private Sub New()
    End Sub

    Public Shared Function GetItemList(fldId As Long) As String()
        SyncLock _itmLstLock
        If _itmLst Is Nothing Then
            _itmLst = InAdditionalField.GetFldDistinctVal()
        End If

        If _itmLst.ContainsKey(fldId) Then
            ' ToArray hands back a copy, so callers cannot change the cached list.
            Return _itmLst(fldId).ToArray()
        End If
        End SyncLock

        Return {}
    End Function

    Public Shared Sub AddItems(fldId As Long, val As String())
        SyncLock _itmLstLock
        ' Fields missing from the cache are ignored. Empty strings and values already present are
        ' skipped.
        If _itmLst.ContainsKey(fldId) Then
            Dim lst = _itmLst(fldId)
            For Each v As String In val
                If v.Length > 0 Then
                    If Not lst.Contains(v) Then
                        lst.Add(v)
                    End If
                End If
            Next
        End If
        End SyncLock
    End Sub

    Public Shared Sub DeleteVal(fldId As Long, fldVal As String)
        ' The server delete runs before the lock is taken.
        InAdditionalField.DeleteDistinctVal(fldId, fldVal)

        SyncLock _itmLstLock
        If _itmLst.ContainsKey(fldId) Then
            _itmLst(fldId).Remove(fldVal)
        End If
        End SyncLock
    End Sub
End Class
End Namespace
