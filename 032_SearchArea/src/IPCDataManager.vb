''' <summary>
''' Wraps an IPCSelect.Itf instance to look up IPC items by id, key or search term, and tidies each
''' returned item's Text before handing it out. Key lookups strip surrounding whitespace and slashes
''' first. The three events relay the wrapped object's events. Because the ByRef flags are passed
''' through, a listener's isMatch, isTreated or cancel values reach the wrapped object. ItemFound
''' results are cleaned before they are relayed. GetHighestLevelItem builds on GetItemsByKey to keep
''' only the shallowest levels.
''' </summary>
Public Class IPCDataManager


    Event ItemComparison(ByVal searchString As String, ByVal itm As IPCSelect.IPCItem, ByRef isMatch As Boolean, ByRef isTreated As Boolean)
    Event ItemFound(ByVal itms() As IPCSelect.IPCItem)
    Event Progress(ByVal act As Long, ByVal max As Long, ByRef cancel As Boolean)

    Private WithEvents meIpcData As New IPCSelect.Itf

    Public Function ContainsKey(ByVal ipcId As Integer) As Boolean
        Dim itm As IPCSelect.IPCItem
        itm = meIpcData.GetItemById(ipcId)
        Return Not (itm Is Nothing)

    End Function

    ''' <summary>
    ''' Wraps the single result in an array to reuse CorrectItemText; an unknown id yields Nothing,
    ''' which the cleanup skips.
    ''' </summary>
    Public Function GetNode(ByVal ipcId As Integer) As IPCSelect.IPCItem
        Dim itms() As IPCSelect.IPCItem
        itms = New IPCSelect.IPCItem() {meIpcData.GetItemById(ipcId)}
        CorrectItemText(itms)
        Return itms(0)

    End Function

    Public Function GetItemsByTerm(ByVal inTerm As String) As IPCSelect.IPCItem()
        Dim itms() As IPCSelect.IPCItem
        itms = meIpcData.GetItemsByTerm(inTerm)
        CorrectItemText(itms)
        Return itms
    End Function

    Public Function GetItemsByKey(ByVal inKey As String) As IPCSelect.IPCItem()
        Dim itms() As IPCSelect.IPCItem
        itms = meIpcData.GetItemsByKey(TrimIPCKey(inKey), 300000)
        CorrectItemText(itms)
        Return itms
    End Function

    Public Function GetItemByKey(ByVal inKey As String) As IPCSelect.IPCItem
        Dim itms() As IPCSelect.IPCItem
        itms = New IPCSelect.IPCItem() {meIpcData.GetItemByKey(TrimIPCKey(inKey))}
        CorrectItemText(itms)
        Return itms(0)
    End Function


    ''' <summary>
    ''' Trims again after removing slashes, so "/ A01B /" becomes " A01B " and then "A01B".
    ''' </summary>
    Private Function TrimIPCKey(ByVal key As String) As String
        Return key.Trim.Trim(New Char() {"/"c}).Trim
    End Function

    Public Shared Function GetShortIPCName(ByVal inString As String) As String
        Dim pars As New IPCSelect.IPCStringParser
        Dim itm As IPCSelect.IPCItem = pars.CreateItemFromKey(inString)
        ' Input the parser cannot turn into an item gives an empty string.
        If itm Is Nothing Then Return ""
        Return itm.GetKey(True)
    End Function

    ''' <summary>
    ''' Keeps items at the smallest Level found and one level below it, so levels 3,4,5,4 keep the 3
    ''' and both 4s. With no items, hightLevel stays -1 and the empty array comes back unsorted.
    ''' </summary>
    Public Function GetHighestLevelItem(ByVal key As String) As IPCSelect.IPCItem()
        Dim itms() As IPCSelect.IPCItem = Me.GetItemsByKey(key)
        Dim hightLevel As Integer = -1
        For Each itm As IPCSelect.IPCItem In itms
            If itm.Level < hightLevel Or hightLevel = -1 Then
                hightLevel = itm.Level
            End If
        Next
        If hightLevel > -1 Then
            Dim lst As New List(Of IPCSelect.IPCItem)
            Dim isort As New IPCSelect.IPCItemSorter
            For Each itm As IPCSelect.IPCItem In itms
                If itm.Level = hightLevel Or itm.Level = hightLevel + 1 Then
                    lst.Add(itm)
                End If
            Next
            itms = lst.ToArray
            isort.SortIPCList(itms)

        End If
        ' GetItemsByKey already cleaned these items, so this is a second pass.
        Me.CorrectItemText(itms)
        Return itms
    End Function

    Private Sub meIpcData_ItemComparison(ByVal searchString As String, ByVal itm As IPCSelect.IPCItem, ByRef isMatch As Boolean, ByRef isTreated As Boolean) Handles meIpcData.ItemComparison
        RaiseEvent ItemComparison(searchString, itm, isMatch, isTreated)
    End Sub

    Private Sub meIpcData_ItemFound(ByVal itms() As IPCSelect.IPCItem) Handles meIpcData.ItemFound
        ' Cleans before relaying, so listeners see the same text as direct lookups.
        CorrectItemText(itms)
        RaiseEvent ItemFound(itms)
    End Sub

    Private Sub CorrectItemText(ByRef itms() As IPCSelect.IPCItem)
        For Each itm As IPCSelect.IPCItem In itms
            If Not itm Is Nothing Then
                ' Longer runs shrink first. For example, seven spaces become three after the
                ' 5-space pass and one after the 3-space pass.
                itm.Text = itm.Text.Replace(StrDup(5, " "), " ").Replace(StrDup(4, " "), " ").Replace(StrDup(3, " "), " ").Replace(StrDup(2, " "), " ")
                itm.Text = Common.Data.XML.EntityConverter.RemoveXMLTags(itm.Text)
                itm.Text = Common.Data.XML.EntityConverter.Convert(itm.Text, True)
            End If
        Next
    End Sub

    Private Sub meIpcData_Progress(ByVal act As Long, ByVal max As Long, ByRef cancel As Boolean) Handles meIpcData.Progress
        RaiseEvent Progress(act, max, cancel)
    End Sub
End Class
