''' <summary>
''' Looks classes up in the catalogue by id, by text and by class key. Each search reads the file
''' once, reporting Progress and letting an ItemComparison handler decide a match; a search for
''' several items ends with ItemFound.
''' </summary>
Public Class Itf
    Public Event ItemComparison(ByVal searchString As String, ByVal itm As IPCItem, ByRef isMatch As Boolean, ByRef isTreated As Boolean)
    Public Event ItemFound(ByVal itms() As IPCItem)
    Public Event Progress(ByVal act As Long, ByVal max As Long, ByRef cancel As Boolean)

    Public Function GetItemById(ByVal id As Integer) As IPCItem
        Dim itm As IPCItem = Nothing
        IPCList.GetItemsById(New Integer() {id}).TryGetValue(id, itm)
        Return itm
    End Function

    ''' <summary>
    ''' Items whose text holds the term, in any case.
    ''' </summary>
    Public Function GetItemsByTerm(ByVal term As String) As IPCItem()
        Dim lowTerm As String = term.ToLower
        Return Search(term, Function(itm) itm.Text.ToLower.Contains(lowTerm), Integer.MaxValue)
    End Function

    ''' <summary>
    ''' The class of the key and all classes below it, e.g. "A01B 33" gives A01B 33/00, 33/02 and
    ''' so on; at most maxItems.
    ''' </summary>
    Public Function GetItemsByKey(ByVal key As String, ByVal maxItems As Integer) As IPCItem()
        Dim proto As IPCItem = New IPCStringParser().CreateItemFromKey(key)
        If proto Is Nothing Then Return New IPCItem() {}
        Return Search(key, Function(itm) KeyStartsWith(itm, proto), maxItems)
    End Function

    ''' <summary>
    ''' The class of exactly this key, or Nothing.
    ''' </summary>
    Public Function GetItemByKey(ByVal key As String) As IPCItem
        Dim proto As IPCItem = New IPCStringParser().CreateItemFromKey(key)
        If proto Is Nothing Then Return Nothing
        Return IPCList.SearchOneItem(proto)
    End Function

    Private Function Search(ByVal searchString As String, ByVal isMatch As Func(Of IPCItem, Boolean), ByVal maxItems As Integer) As IPCItem()
        Dim result As New List(Of IPCItem)
        Dim ipcRdr As FileIPCDataReader = IPCList.GetIpcReader
        Dim itm As New IPCItem
        Dim cancel As Boolean = False

        While Not cancel AndAlso result.Count < maxItems AndAlso ipcRdr.ReadValuesStream(itm)
            Dim match As Boolean = False
            Dim treated As Boolean = False
            RaiseEvent ItemComparison(searchString, itm, match, treated)
            If Not treated Then match = isMatch(itm)
            If match Then
                result.Add(itm)
                itm = New IPCItem
            End If
            RaiseEvent Progress(ipcRdr.Position, ipcRdr.Length, cancel)
        End While
        ipcRdr.Close()

        If result.Count > 0 Then RaiseEvent ItemFound(result.ToArray)
        Return result.ToArray
    End Function

    ''' <summary>
    ''' True when every part the proto key has is the same in itm; parts after them may differ.
    ''' </summary>
    Private Shared Function KeyStartsWith(ByVal itm As IPCItem, ByVal proto As IPCItem) As Boolean
        Dim parts() As Object = {itm.C1, itm.C2, itm.C3, itm.C4, itm.C5, itm.C6, itm.C7, itm.C8, itm.C9, itm.C10, itm.C11, itm.C12, itm.C13, itm.C14, itm.C15}
        Dim protoParts() As Object = {proto.C1, proto.C2, proto.C3, proto.C4, proto.C5, proto.C6, proto.C7, proto.C8, proto.C9, proto.C10, proto.C11, proto.C12, proto.C13, proto.C14, proto.C15}
        For i As Integer = 0 To parts.Length - 1
            If protoParts(i).Equals("-") OrElse protoParts(i).Equals(CShort(-1)) Then Exit For
            If Not parts(i).Equals(protoParts(i)) Then Return False
        Next
        Return True
    End Function
End Class
