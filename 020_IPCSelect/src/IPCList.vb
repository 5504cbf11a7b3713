' Reads records from a single database file through FileIPCDataReader, which each public method
' gets from GetIpcReader, scans sequentially and closes before returning. Lookups by id, term,
' prefix or prototype are single forward passes. GetItemsById and GetItemsTree stop early because
' they expect records in ascending Id order. GetTree and GetItemsTree keep a set of pending ids
' and rewind the reader with Reset for another pass, as long as ids remain and the last pass found
' one. A record object is reused between reads and is replaced only once it has been kept.
Imports System
Imports System.Windows.Forms


Public Class IPCList

    Private Class IpcLevelSearch
        Public Id As Integer
        Public Level As Integer
        Public Sub New(i As Integer, l As Integer)
            Id = i
            Level = l
        End Sub
    End Class

    ''' <summary>
    ''' Shared by all calls. GetIpcReader replaces it with the file the user picks, so that choice
    ''' holds for the rest of the process.
    ''' </summary>
    Private Shared ipcPath As String = AppDomain.CurrentDomain.BaseDirectory & "\IPC"


    ''' <summary>
    ''' Returns records keyed by id, and ids with no record are simply absent. Array.Sort reorders
    ''' the caller's array in place. A repeated input id gets no second match, because the stream
    ''' has already moved past its record.
    ''' </summary>
    Public Shared Function GetItemsById(ipcIds() As Integer) As Dictionary(Of Integer, IPCItem)
        Dim ipcList As New Dictionary(Of Integer, IPCItem)
        Dim ipcEnum As System.Collections.IEnumerator
        Dim ipcRdr As FileIPCDataReader = GetIpcReader

        Array.Sort(ipcIds)
        ipcEnum = ipcIds.GetEnumerator
        Dim ipcItm As New IPCItem()
        ' True while ipcItm holds a record already read but not yet matched, so the inner loop
        ' tests it again instead of reading over it.
        Dim itmRead As Boolean = False
        While ipcEnum.MoveNext
            Dim nextId As Integer = ipcEnum.Current
            ' Relies on records arriving in ascending Id order. A record past nextId ends the
            ' search for that id, and that id is left out; the record is held for the next id.
            While itmRead OrElse ipcRdr.ReadValuesStream(ipcItm)
                itmRead = False
                If ipcItm.Id = nextId Then
                    ipcList.Add(nextId, ipcItm)
                    ipcItm = New IPCItem()
                    Exit While
                ElseIf ipcItm.Id > nextId Then
                    itmRead = True
                    Exit While
                End If
            End While
        End While
        ipcRdr.Close()
        Return ipcList
    End Function

    ''' <summary>
    ''' Does a case-insensitive substring search on Text, and an empty searchExpr matches every
    ''' record. The limit is checked after each read, so the scan ends early once enough matches are
    ''' held.
    ''' </summary>
    Public Shared Function GetItemsByTerm(searchExpr As String, Optional maxItems As Integer = Integer.MaxValue) As IPCItem()
        Dim ipcList As New List(Of IPCItem)
        Dim ipcRdr As FileIPCDataReader = GetIpcReader
        Dim ipcItm As New IPCItem()

        searchExpr = searchExpr.ToLower
        While ipcRdr.ReadValuesStream(ipcItm)
            If ipcItm.Text.ToLower.Contains(searchExpr) Then
                ipcList.Add(ipcItm)
                ipcItm = New IPCItem()
            End If
            If ipcList.Count > maxItems Then
                Exit While
            End If
        End While
        ipcRdr.Close()
        Return ipcList.ToArray
    End Function

    ''' <summary>
    ''' Walks up through ParId links with one GetItemsById call per step, each opening and scanning
    ''' the file anew. The result holds id itself plus each ancestor found. The walk stops before
    ''' parent id 100000 or at the first id with no record.
    ''' </summary>
    Public Shared Function GetAllParents(id As Integer) As Dictionary(Of Integer, IPCItem)
        Dim parIpcs As New Dictionary(Of Integer, IPCItem)
        Dim ipcRdr As FileIPCDataReader = IPCList.GetIpcReader
        Dim parId As Integer = id
        Dim ipcIds(0) As Integer
        Dim parItm As IPCItem

        While parId <> 100000
            ipcIds(0) = parId
            With IPCList.GetItemsById(ipcIds)
                parItm = Nothing
                If .TryGetValue(parId, parItm) Then
                    parIpcs.Add(parId, parItm)
                    parId = parItm.ParId
                Else
                    Exit While
                End If
            End With
        End While
        ipcRdr.Close()

        Return parIpcs
    End Function

    ''' <summary>
    ''' Returns the first record in file order that Compare accepts against protoItem, or Nothing.
    ''' The reused item is reset between candidates, and the match is returned without being read
    ''' over.
    ''' </summary>
    Public Shared Function SearchOneItem(protoItem As IPCItem) As IPCItem
        Dim ipcItm As IPCItem = Nothing
        Dim ipcRdr As FileIPCDataReader = IPCList.GetIpcReader
        Dim itm As New IPCItem

        While ipcRdr.ReadValuesStream(itm)
            If itm.Compare(protoItem) Then
                ipcItm = itm
                Exit While
            Else
                itm.Reset()
            End If
        End While
        ipcRdr.Close()

        Return ipcItm
    End Function

    ''' <summary>
    ''' Collects topId and its descendants down to level generations: level 0 gives only topId, and
    ''' level 1 adds its children. ilItemList maps each id still to be found to its remaining depth.
    ''' </summary>
    Public Shared Function GetTree(topId As Integer, level As Integer) As Dictionary(Of Integer, IPCItem)
        Dim dItems As New Dictionary(Of Integer, IPCItem)
        Dim nextIpc As Integer
        Dim ipcRdr As FileIPCDataReader = IPCList.GetIpcReader
        Dim itm As IPCItem
        Dim ilItemList As New Dictionary(Of Integer, IpcLevelSearch)
        Dim ilItem As IpcLevelSearch
        Dim nextId As Integer
        Dim childId As Integer
        Dim cnt As Integer

        ilItemList.Add(topId, New IpcLevelSearch(topId, level))
        itm = New IPCItem
        nextIpc = topId
        ilItem = Nothing
        While ilItemList.Count > 0
            cnt = 0
            While ipcRdr.ReadValuesStream(itm) And ilItemList.Count > 0
                If ilItemList.TryGetValue(itm.Id, ilItem) Then
                    ilItemList.Remove(itm.Id)
                    If ilItem.Level > 0 Then
                        For Each nextId In itm.ChildList
                            If Not ilItemList.ContainsKey(nextId) Then
                                ilItemList.Add(nextId, New IpcLevelSearch(nextId, ilItem.Level - 1))
                            End If
                        Next
                    End If
                    dItems.Add(itm.Id, itm)
                    cnt += 1
                    itm = New IPCItem
                Else
                    ' A record whose parent is still pending is taken without waiting for the
                    ' parent, provided the parent's depth exceeds 1. If that depth exceeds 2, its
                    ' children are queued two levels down: for example, parent depth 3 queues them
                    ' at depth 1.
                    If ilItemList.TryGetValue(itm.ParId, ilItem) Then
                        If ilItem.Level > 1 Then
                            If ilItem.Level > 2 Then
                                For Each childId In itm.ChildList
                                    If Not ilItemList.ContainsKey(childId) Then
                                        ilItemList.Add(childId, New IpcLevelSearch(childId, ilItem.Level - 2))
                                    End If
                                Next
                            End If
                            dItems.Add(itm.Id, itm)
                            itm = New IPCItem
                        End If
                    End If
                End If
            End While
            ' Only records found directly in ilItemList count, so ids missing from the file end
            ' the search instead of forcing endless passes.
            If cnt = 0 Then Exit While

            ' A record taken through the else branch can be queued again when its parent is read
            ' later in the pass. Removing it here keeps the next pass from adding it to dItems
            ' twice.
            For Each pair As KeyValuePair(Of Integer, IPCItem) In dItems
                ilItemList.Remove(pair.Key)
            Next
            If ilItemList.Count > 0 Then
                ipcRdr.Reset()
            End If
        End While
        ipcRdr.Close()

        Return dItems
    End Function

    Public Shared Function GetSuggestions(searchExpr As String, cnt As Integer) As IPCItem()
        Dim ipcList As New List(Of IPCItem)
        Dim ipcRdr As FileIPCDataReader = GetIpcReader
        Dim ipcItm As New IPCItem()

        While ipcRdr.ReadValuesStream(ipcItm)

            If ipcItm.Text.StartsWith(searchExpr) Then
                ipcList.Add(ipcItm)
                ipcItm = New IPCItem()
                If ipcList.Count > cnt Then
                    Exit While
                End If
            End If
        End While
        ipcRdr.Close()
        Return ipcList.ToArray
    End Function

    ''' <summary>
    ''' Loads the requested classes plus the ancestors reachable through ParId, keyed by id.
    ''' classesToLoad is copied so the caller's list is left unchanged. Each found record queues its
    ''' parent unless that parent is already loaded.
    ''' </summary>
    Public Shared Function GetItemsTree(classesToLoad As List(Of Integer)) As Dictionary(Of Integer, IPCItem)
        Dim ipcList As New Dictionary(Of Integer, IPCItem)
        Dim allClasses As New List(Of Integer)(classesToLoad)
        Dim ipcRdr As FileIPCDataReader = GetIpcReader
        Dim itm As New IPCItem
        Dim cnt As Integer, maxId As Integer

        While allClasses.Count > 0
            cnt = 0
            maxId = 0
            For Each itmId As Integer In allClasses
                If itmId > maxId Then maxId = itmId
            Next
            While ipcRdr.ReadValuesStream(itm)
                ' Once a record passes the largest pending id, the rest of this pass cannot hold
                ' one. For example, pending ids 120 and 340 end the pass at the first record above
                ' 340.
                If itm.Id > maxId Then Exit While
                If allClasses.Contains(itm.Id) Then
                    If Not ipcList.ContainsKey(itm.Id) Then ipcList.Add(itm.Id, itm)
                    If Not ipcList.ContainsKey(itm.ParId) Then
                        allClasses.Add(itm.ParId)
                        If itm.ParId > maxId Then maxId = itm.ParId
                    End If
                    cnt += 1
                    allClasses.Remove(itm.Id)
                    itm = New IPCItem
                    If allClasses.Count = 0 Then Exit While
                End If
            End While
            If cnt = 0 Then Exit While
            ' Parents queued during a pass can lie earlier in the file, so the reader is rewound.
            If allClasses.Count > 0 Then ipcRdr.Reset()
        End While
        ipcRdr.Close()
        Return ipcList
    End Function


    ''' <summary>
    ''' If the file is missing, the user is asked through an OpenFileDialog, which needs a UI STA
    ''' thread. A cancelled dialog or a chosen file that does not exist throws
    ''' FileNotFoundException.
    ''' </summary>
    Friend Shared Function GetIpcReader()
        If Not IO.File.Exists(ipcPath) Then
            Dim ipcFileFinder As New OpenFileDialog
            ipcFileFinder.Title = "Select IPC Database"
            ipcFileFinder.FileName = ipcPath
            ipcFileFinder.InitialDirectory = AppDomain.CurrentDomain.BaseDirectory
            If ipcFileFinder.ShowDialog = DialogResult.OK Then
                ipcPath = ipcFileFinder.FileName
            End If
            If Not IO.File.Exists(ipcPath) Then Throw New IO.FileNotFoundException("IPC database was not found")
        End If

        Return New FileIPCDataReader(ipcPath)
    End Function

End Class
