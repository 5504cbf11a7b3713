Option Explicit On 
Option Strict On

''' <summary>
''' Keeps the visible rows of a NodeTreeView as a doubly linked list of NodeSkipListItem in display
''' order, each item carrying its RowId. A parent comes before its child rows. Every edit must shift
''' the RowIds of all later items so they stay ascending. Lookups by row walk the list from the
''' root, so their cost grows with the row number.
''' </summary>
Public Class NodeSkipList
    Protected m_rootNode As NodeSkipListItem
    Protected m_rowCnt As Integer
    Protected m_sorter As NodeSorter
    Protected m_filter As NodeFilter        'Filter for Visibleity - Child not matching - no Enabled or gray colors
    Protected m_EnabledFilter As NodeFilter 'Filter for Enabled Property - Child not matching - switch in color to enabled or gray
    Protected m_firstVisibleRow As Integer
    Protected m_lastVisibleRow As Integer
    ''' <summary>
    ''' Keyed by the items' RowIds; RekeySelection keys it again after an edit shifted rows.
    ''' </summary>
    Protected m_selectedItems As Dictionary(Of Integer, NodeSkipListItem)

#Region "Construction"
    Protected WithEvents m_view As NodeTreeView

    Public Sub New(ByVal view As NodeTreeView, ByVal filter As NodeFilter, ByVal sorter As NodeSorter)
        m_view = view
        m_filter = filter
        m_sorter = sorter
        m_selectedItems = New Dictionary(Of Integer, NodeSkipListItem)
    End Sub

    Public Sub New(ByVal view As NodeTreeView)
        m_view = view
        m_selectedItems = New Dictionary(Of Integer, NodeSkipListItem)
    End Sub

#End Region

#Region " properties "
    Public ReadOnly Property Filter() As NodeFilter
        Get
            Return m_filter
        End Get
    End Property
    Public ReadOnly Property Sorter() As NodeSorter
        Get
            Return m_sorter
        End Get
    End Property
    Public ReadOnly Property RowCount() As Integer
        Get
            Return m_rowCnt
        End Get
    End Property
#End Region


#Region "skiplist population"
    Public Sub LoadSkipList()
        Dim range As NodeSkipListItemRange
        ' A hidden root takes RowId -1, so its first child becomes row 0.
        Dim rid As Integer = -1

        If m_view.ShowRoot Then
            rid = 0
        End If
        range = ProcessNode(m_view.Root, rid, Nothing)

        m_rootNode = range.FirstNode
        ' Marked expanded so that InsertNode accepts new top-level nodes under the root.
        m_rootNode.IsExpanded = True
        ' Example: a hidden root with three children gives RowIds -1, 0, 1, 2 and a row count of
        ' 3.
        m_rowCnt = range.LastNode.RowId + 1
    End Sub

    ''' <summary>
    ''' Walks from the row at or before firstVisibleRow up to lastVisibleRow. Wherever two
    ''' neighbouring items have RowIds that are not consecutive, it generates the child rows of the
    ''' node before the gap and splices them in.
    ''' </summary>
    Public Sub FillHoles(ByVal firstVisibleRow As Integer, ByVal lastVisibleRow As Integer)
        Dim holestartskitem As NodeSkipListItem
        Dim nextitem As NodeSkipListItem

        m_firstVisibleRow = firstVisibleRow
        m_lastVisibleRow = lastVisibleRow

        ' FindSkipListItemBefore dereferences m_rootNode, so the list must be loaded first.
        If m_rootNode Is Nothing Then
            LoadSkipList()
        End If

        holestartskitem = FindSkipListItemBefore(firstVisibleRow)
        Do
            If holestartskitem Is Nothing OrElse holestartskitem.RowId >= lastVisibleRow Then Exit Do

            nextitem = holestartskitem.NextItem
            'was there a gap?
            If nextitem IsNot Nothing AndAlso nextitem.RowId <> holestartskitem.RowId + 1 Then
                'fill gap
                Dim range As NodeSkipListItemRange
                Dim rowid As Integer = holestartskitem.RowId + 1

                ' holestartskitem is reused, as in ReloadExpandedNode, so only its child rows are
                ' made, linked after it; a new item would repeat its node in the row after it.
                range = ProcessNode(holestartskitem.Nde, rowid, holestartskitem.Parent, holestartskitem)
                NodeSkipListItem.Link(holestartskitem, holestartskitem.FirstChild)
                NodeSkipListItem.Link(range.LastNode, nextitem)

                ' Re-reading NextItem continues the walk into the spliced rows instead of past
                ' them.
                nextitem = holestartskitem.NextItem
            End If

            holestartskitem = nextitem
        Loop
    End Sub

    ''' <summary>
    ''' Creates the item for nde, unless skItem is given; that item is reused with its RowId
    ''' unchanged. Then adds one item per sorted, filtered child, linked after it in order. rowid is
    ''' ByRef: each new item takes its current value and increments it, so on return it is one past
    ''' the last RowId used. When skItem is given, FirstNode of the result stays Nothing. LastNode
    ''' is the last linked item, or the node's own item when it has no visible children.
    ''' </summary>
    Protected Function ProcessNode(ByVal nde As Node, ByRef rowid As Integer, ByVal parent As NodeSkipListItem, Optional ByVal skItem As NodeSkipListItem = Nothing) As NodeSkipListItemRange
        Dim childs As Node()
        Dim prevChild As NodeSkipListItem
        Dim curSKitem As NodeSkipListItem
        Dim result As New NodeSkipListItemRange

        If skItem Is Nothing Then
            curSKitem = New NodeSkipListItem(rowid, nde)
            curSKitem.Parent = parent
            result.FirstNode = curSKitem
        Else
            curSKitem = skItem
        End If
        prevChild = curSKitem
        'now process all child nodes
        childs = SortAndFilterChilds(nde)
        For Each chld As Node In childs
            Dim newchild As NodeSkipListItem

            newchild = New NodeSkipListItem(rowid, chld)
            newchild.Parent = curSKitem
            ' The first child links directly after curSKitem, which is what lets FirstChild be
            ' read from NextItem below.
            NodeSkipListItem.Link(prevChild, newchild)

            If Me.m_EnabledFilter IsNot Nothing Then
                newchild.IsEnabled = m_EnabledFilter.Match(chld)
                ' A matching child forces only its direct parent enabled, even if the parent
                ' itself failed the filter.
                If newchild.IsEnabled AndAlso newchild.Parent IsNot Nothing Then
                    newchild.Parent.IsEnabled = True
                End If

            End If

            prevChild = newchild
            ' newchild was created above with IsExpanded False, so deeper levels are added only
            ' later by ReloadExpandedNode.
            If newchild.IsExpanded Then
                Dim subtreeRange As NodeSkipListItemRange

                subtreeRange = ProcessNode(chld, rowid, newchild)
                NodeSkipListItem.Link(newchild, subtreeRange.FirstNode)
                prevChild = subtreeRange.LastNode
            End If
        Next

        If childs.Count > 0 Then
            curSKitem.FirstChild = curSKitem.NextItem
            curSKitem.LastChild = prevChild
        Else
            curSKitem.FirstChild = Nothing
            curSKitem.LastChild = Nothing
        End If

        result.LastNode = prevChild
        Return result
    End Function
#End Region

#Region " filter & sort "

    ''' <summary>
    ''' Returns the view's children, keeping only those the filter matches, in sorter order; with
    ''' neither set, the view's order is kept.
    ''' </summary>
    Protected Function SortAndFilterChilds(ByVal nde As Node) As Node()
        'filter & sort nodes
        Dim nodes As Node()
        Dim chldList As List(Of Node)

        nodes = m_view.GetChilds(nde)
        chldList = New List(Of Node)(nodes.Count)

        'filtering
        If m_filter IsNot Nothing Then
            For Each chld As Node In nodes
                If m_filter.Match(chld) Then
                    chldList.Add(chld)
                End If
            Next
        Else
            chldList.AddRange(nodes)
        End If

        'sorting
        If m_sorter IsNot Nothing Then
            ' List.Sort is not stable, so children the sorter ranks equal may come out in any
            ' order.
            chldList.Sort(m_sorter)
        End If
        Return chldList.ToArray
    End Function
#End Region

#Region " find items in SkipList"
    ''' <summary>
    ''' Linear walk from the root. Throws unless an item has exactly RowId rowIdx, so every row
    ''' accessor built on it fails for a row outside the list.
    ''' </summary>
    Protected Function FindSkipListItem(ByVal rowIdx As Integer) As NodeSkipListItem
        Dim found As NodeSkipListItem

        found = m_rootNode

        While found IsNot Nothing AndAlso found.NextItem IsNot Nothing AndAlso found.NextItem.RowId <= rowIdx
            found = found.NextItem
        End While

        Do While found.PrevItem IsNot Nothing AndAlso found.PrevItem.RowId >= rowIdx
            found = found.PrevItem
        Loop

        If found.RowId <> rowIdx Then
            Throw New Exception("skiplistitem was not found")
        End If
        Return found
    End Function

    ''' <summary>
    ''' Same walk without the exact-match check: returns the item at rowIdx or the nearest one
    ''' before it. m_rootNode must already be set.
    ''' </summary>
    Protected Function FindSkipListItemBefore(ByVal rowIdx As Integer) As NodeSkipListItem
        'this methode doent prove if item at rowIdx exist it
        'find the row left to rowIdx
        Dim found As NodeSkipListItem

        found = m_rootNode

        While found IsNot Nothing AndAlso found.NextItem IsNot Nothing AndAlso found.NextItem.RowId <= rowIdx
            found = found.NextItem
        End While

        Do While found.PrevItem IsNot Nothing AndAlso found.PrevItem.RowId >= rowIdx
            found = found.PrevItem
        Loop

        Return found
    End Function

    ''' <summary>
    ''' Searches the child rows of parentSkipListItem, up to the RowId of its LastChild, for the
    ''' item holding nde. Returns Nothing if nde fails the filter or is not in that range, as when
    ''' the parent shows no child rows.
    ''' </summary>
    Protected Function FindSkipListItem(ByVal parentSkipListItem As NodeSkipListItem, ByVal nde As Node) As NodeSkipListItem
        'the nde forced as child must match the filter 
        If m_filter IsNot Nothing AndAlso Not m_filter.Match(nde) Then
            Return Nothing
        End If

        Dim found As NodeSkipListItem
        Dim rowIdxLastChild As Integer

        found = parentSkipListItem.NextItem
        If found Is Nothing OrElse (nde.Level > found.Nde.Level AndAlso (parentSkipListItem.LastChild Is Nothing Or found.NextItem Is Nothing)) Then
            Return Nothing
        End If

        rowIdxLastChild = parentSkipListItem.LastChild.RowId
        If m_sorter IsNot Nothing Then
            While m_sorter.Compare(found.Nde, nde) <> 0
                found = found.NextItem
                If found Is Nothing OrElse found.RowId > rowIdxLastChild Then
                    Return Nothing
                End If
            End While
        End If
        ' The match is by object identity, not by equal values.
        Do Until Object.ReferenceEquals(found.Nde, nde)
            found = found.NextItem
            If found Is Nothing OrElse found.RowId > rowIdxLastChild Then
                Return Nothing
            End If
        Loop
        Return found
    End Function
#End Region

#Region "IModle Row interface"
    ''' <summary>
    ''' The getter looks only at the dictionary. The setter keeps the dictionary and the item's
    ''' IsSelected flag in step, and throws through FindSkipListItem for a row that does not exist.
    ''' </summary>
    Default Public Property RowIsSelected(ByVal rowIdx As Integer) As Boolean
        Get
            Return m_selectedItems.ContainsKey(rowIdx)
        End Get
        Set(ByVal value As Boolean)
            Dim skItem As NodeSkipListItem

            skItem = FindSkipListItem(rowIdx)
            If skItem.IsSelected And Not value Then
                m_selectedItems.Remove(rowIdx)
            ElseIf Not skItem.IsSelected And value Then
                m_selectedItems.Add(rowIdx, skItem)
            End If
            skItem.IsSelected = value
        End Set
    End Property

    Public Property RowIsEnabled(ByVal rowIdx As Integer) As Boolean

        Get
            Dim result As Boolean
            Dim skItem As NodeSkipListItem

            skItem = FindSkipListItem(rowIdx)
            result = skItem.IsEnabled
            Return result
        End Get
        Set(ByVal value As Boolean)
            Dim skItem As NodeSkipListItem

            skItem = FindSkipListItem(rowIdx)
            skItem.IsEnabled = value
        End Set
    End Property

#End Region


#Region "Node Selection"
    Public Function GetSelectedNodes() As Node()
        Dim result As New List(Of Node)
        ' Entries are skipped unless the item's IsSelected is still set.
        For Each sl As KeyValuePair(Of Integer, NodeSkipListItem) In m_selectedItems
            If sl.Value.IsSelected Then
                result.Add(sl.Value.Nde)
            End If
        Next
        Return result.ToArray
    End Function
    ''' <summary>
    ''' Do count the selected rows
    ''' </summary>
    ''' <returns>0 if no rows are selected</returns>
    ''' <remarks></remarks>
    Public Function GetSelectedCount() As Long
        Dim result As Long = 0
        For Each sl As KeyValuePair(Of Integer, NodeSkipListItem) In m_selectedItems
            If sl.Value.IsSelected Then
                result += 1
            End If
        Next
        Return result
    End Function
    ''' <summary>
    ''' Replaces the selection. Nodes without a visible row are skipped. A node listed twice would
    ''' add the same RowId twice, which Dictionary.Add rejects with an exception.
    ''' </summary>
    Public Sub SetSelectedNodes(ByVal selectedNodes() As Node)
        Dim skItem As NodeSkipListItem

        ClearSelection()

        For Each nde As Node In selectedNodes
            skItem = FindSkipListItem(nde)
            If skItem IsNot Nothing Then
                m_selectedItems.Add(skItem.RowId, skItem)
                skItem.IsSelected = True
            End If
        Next
    End Sub

    Public Function GetFirstSelectedNode() As NodeSkipListItem
        For Each sl As KeyValuePair(Of Integer, NodeSkipListItem) In m_selectedItems
            If sl.Value.IsSelected Then
                Return (sl.Value)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Single selection: anything selected before is cleared.
    ''' </summary>
    Public Sub SelectNode(ByVal nde As NodeSkipListItem)
        ClearSelection()
        m_selectedItems.Add(nde.RowId, nde)
        nde.IsSelected = True
    End Sub

    Public Sub ClearSelection()
        For Each sl As KeyValuePair(Of Integer, NodeSkipListItem) In m_selectedItems
            sl.Value.IsSelected = False
        Next
        m_selectedItems.Clear()
    End Sub

    ''' <summary>
    ''' Returns the first dictionary entry in enumeration order, which Dictionary does not define as
    ''' the lowest row, without checking IsSelected. Returns -1 when the selection is empty.
    ''' </summary>
    Public Function GetFirstSelectedRowIdx() As Integer
        For Each sl As KeyValuePair(Of Integer, NodeSkipListItem) In m_selectedItems
            Return (sl.Value.RowId)
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Keys the selection again by the RowIds of the items now in the list, after an edit shifted
    ''' or removed rows. Items no longer in the list leave the selection, as in Rebuild.
    ''' </summary>
    Protected Sub RekeySelection()
        Dim nextItem As NodeSkipListItem = m_rootNode

        If m_selectedItems.Count = 0 Then Return
        m_selectedItems.Clear()
        While nextItem IsNot Nothing
            If nextItem.IsSelected Then
                m_selectedItems.Add(nextItem.RowId, nextItem)
            End If
            nextItem = nextItem.NextItem
        End While
    End Sub
#End Region

#Region "Tree modification - insert, remove"

    ''' <summary>
    ''' Finds a node's visible item through its ancestor chain. The level-0 ancestor is looked up
    ''' among the root's children, and each deeper ancestor within its parent's child rows. Returns
    ''' Nothing as soon as an ancestor has no row, for example because it is filtered out.
    ''' </summary>
    Protected Function FindSkipListItem(ByVal nde As Node) As NodeSkipListItem
        Dim found As NodeSkipListItem
        Dim cp As Node

        If nde.Level = m_rootNode.Nde.Level Then
            Return m_rootNode
        End If
        '1st check if path to nde is in skiplist
        'collect parentes
        Dim parentPath(nde.Level) As Node
        cp = nde
        While cp.Level >= 0
            parentPath(cp.Level) = cp
            cp = cp.Parent
        End While

        'find parent parentPath(0)
        found = Nothing
        For i As Integer = 0 To parentPath.Length - 1
            If i = 0 Then
                'find level0 parentPath(0)
                found = FindSkipListItemLevel0(parentPath(0))
            Else
                found = FindSkipListItem(found, parentPath(i))
            End If
            If found Is Nothing Then
                Return Nothing
            ElseIf i = parentPath.Length - 1 Then
                Return found
            End If

            If found.NextItem IsNot Nothing AndAlso found.RowId + 1 <> found.NextItem.RowId Then
                'gap after found
                Dim rowid As Integer

                rowid = found.RowId + 1

                Dim sk1 As NodeSkipListItem = found
                Dim sk2 As NodeSkipListItem = found.NextItem
                If sk2 IsNot Nothing Then
                    sk2.PrevItem = sk1
                    sk1.NextItem = sk2
                End If

            End If
        Next
        Return found
    End Function


    ''' <summary>
    ''' Inserts rows for nde and its filtered children under the parent's item and returns the new
    ''' RowId. Returns -1 when nde fails the filter or its parent has no row or is collapsed.
    ''' </summary>
    Public Function InsertNode(ByVal nde As Node, ByVal isSelected As Boolean) As Integer
        Dim nextElem As NodeSkipListItem
        Dim rowsAdded As Integer

        If m_filter IsNot Nothing AndAlso Not m_filter.Match(nde) Then
            Return -1
        End If

        'try to insert nde
        Dim sibling As NodeSkipListItem

        Dim parent As NodeSkipListItem = FindSkipListItem(nde.Parent)
        If parent Is Nothing OrElse Not parent.IsExpanded Then
            Return -1
        End If


        Dim range As NodeSkipListItemRange
        Dim rowid As Integer
        'insert rows in skiplist
        If parent.LastChild Is Nothing Then
            'first parent - node
            sibling = parent
        ElseIf m_sorter Is Nothing Then
            sibling = parent.LastChild
        Else
            sibling = parent.FirstChild

            'Geändert am 29.11.2012, Versuch um Insert-Node schneller zu machen
            Dim lastRowId As Integer = parent.LastChild.RowId 'Geändert am 29.11.2012, Versuch um Insert-Node schneller zu machen
            While m_sorter.Compare(sibling.Nde, nde) < 0
                Dim nextSibling As NodeSkipListItem

                nextSibling = sibling.GetNextSibling()
                If nextSibling Is Nothing Then
                    Exit While
                ElseIf sibling.RowId >= lastRowId Then
                    Exit While 'Geändert am 29.11.2012, Versuch um Insert-Node schneller zu machen
                Else
                    sibling = nextSibling
                End If
            End While
            ' The walk stops at the first sibling not ranked below nde; nde goes in front of it.
            If m_sorter.Compare(sibling.Nde, nde) > 0 Then sibling = sibling.PrevItem
                
        End If
        ' Deeper rows belong to the sibling's subtree, so nde goes after them.
        Do While sibling.NextItem IsNot Nothing AndAlso sibling.NextItem.Nde.Level > nde.Level
            sibling = sibling.NextItem
        Loop

        ' Read before linking, since Link below overwrites sibling.NextItem.
        nextElem = sibling.NextItem
        rowid = sibling.RowId + 1
        range = ProcessNode(nde, rowid, parent)

        If isSelected Then
            ' An entry already held under this RowId is replaced rather than added, so
            ' Dictionary.Add does not throw; RekeySelection below keys that row again.
            If m_selectedItems.ContainsKey(range.FirstNode.RowId) Then
                m_selectedItems(range.FirstNode.RowId) = range.FirstNode
                range.FirstNode.IsSelected = True
            Else
                m_selectedItems.Add(range.FirstNode.RowId, range.FirstNode)
                range.FirstNode.IsSelected = True
            End If
        End If

        'sychonize skip list
        'connect chid items to skip list linked list
        NodeSkipListItem.Link(sibling, range.FirstNode)

        NodeSkipListItem.Link(range.LastNode, nextElem)
        If nextElem Is Nothing OrElse nextElem.Nde.Level < nde.Level Then
            parent.LastChild = range.FirstNode
        End If
        If sibling Is parent Then
            parent.FirstChild = range.FirstNode
        End If
        'Update Offset to show added rows
        rowsAdded = rowid - 1 - sibling.RowId
        If nextElem IsNot Nothing Then 'Geändert am 29.11.2012, Versuch um Insert-Node schneller zu machen
            ' AddRowOffset walks forward from nextElem only, so the newly linked rows keep their
            ' numbers while everything after them moves down.
            nextElem.AddRowOffset(rowsAdded)
        End If
        'update rowcnt
        m_rowCnt += rowsAdded
        RekeySelection()

        Return range.FirstNode.RowId
    End Function

    ''' <summary>
    ''' Remove the node and childes from the model
    ''' </summary>
    ''' <param name="nde"></param>
    ''' <remarks></remarks>
    Public Sub RemoveNode(ByVal nde As Node)
        Dim skit As NodeSkipListItem

        skit = FindSkipListItem(nde)
        If skit Is Nothing Then
            Exit Sub
        End If
        ' The selection entry is keyed by the current RowId, so it is dropped before RowIds shift.
        If skit.IsSelected Then
            m_selectedItems.Remove(skit.RowId)
            skit.IsSelected = False
        End If

        Dim skPrevious As NodeSkipListItem
        Dim skNext As NodeSkipListItem
        ' skit and its visible descendants are cut out by linking the previous item to the next
        ' item at skit's level or above.
        skPrevious = skit.PrevItem
        skNext = skit.GetNextSibling
        'connect pre / next  
        NodeSkipListItem.Link(skPrevious, skNext)
        ' A removed first child is followed by skit's next sibling, a removed last child by its
        ' previous sibling, the ancestor of skPrevious at skit's level; when that climb ends at the
        ' parent, skit was the only child.
        If skit.Parent.FirstChild Is skit Then skit.Parent.FirstChild = skNext
        If skit.Parent.LastChild Is skit Then
            skit.Parent.LastChild = skPrevious
            Do While skit.Parent.LastChild.Nde.Level > skit.Nde.Level
                skit.Parent.LastChild = skit.Parent.LastChild.Parent
            Loop
            If skit.Parent.LastChild Is skit.Parent Then
                skit.Parent.FirstChild = Nothing
                skit.Parent.LastChild = Nothing
            End If
        End If
        If skNext Is Nothing Then
            m_rowCnt = skPrevious.RowId + 1
        Else
            Dim rowoffset As Integer
            ' Example: skit at 5 and the following item at 9 give -4, so rows 5 to 8 are gone and
            ' the following item becomes row 5.
            rowoffset = skit.RowId - skNext.RowId
            skNext.AddRowOffset(rowoffset)
            m_rowCnt += rowoffset
        End If
        RekeySelection()
    End Sub

#End Region

#Region "get node infos with rowIdx"
    ''' <summary>
    ''' 01.05.2011
    ''' </summary>
    ''' <param name="rowIdx"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNode(ByVal rowIdx As Integer) As Node
        Dim skItem As NodeSkipListItem
        skItem = FindSkipListItem(rowIdx)
        Return skItem.Nde
    End Function
    ''' <summary>
    ''' -1 when the node has no visible row.
    ''' </summary>
    Public Function GetRowIdx(ByVal node As Node) As Integer
        Dim skItem As NodeSkipListItem
        skItem = FindSkipListItem(node)
        If skItem Is Nothing Then
            Return -1
        Else
            Return skItem.RowId
        End If

    End Function

    ''' <summary>
    ''' For a child of a hidden root this returns -1, the root's RowId.
    ''' </summary>
    Public Function GetParentRowIdx(ByVal rowidx As Integer) As Integer
        Dim skItem As NodeSkipListItem
        skItem = FindSkipListItem(rowidx)
        Return skItem.Parent.RowId
    End Function
    ''' <summary>
    ''' Is used to reporduce context menues
    ''' </summary>
    ''' <param name="rowIdx"></param>
    ''' <param name="notFoundId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLastSiblingRowIdx(ByVal rowIdx As Integer, ByVal notFoundId As Integer) As Integer
        Dim nde As NodeSkipListItem
        Dim parent As NodeSkipListItem

        ' FindSkipListItem throws for an unknown row instead of returning Nothing, so notFoundId
        ' is returned only when the parent has no last child.
        nde = FindSkipListItem(rowIdx)
        If nde Is Nothing Then
            Return notFoundId
        Else
            parent = nde.Parent
            If parent.LastChild Is Nothing Then
                Return notFoundId
            Else
                Return parent.LastChild.RowId
            End If
        End If
    End Function
#End Region

#Region "Change Model"
    Enum StateAfter As Byte
        collapsed = 1
        expanded = 2
    End Enum
    ''' <summary>
    ''' Compares by reference against the root's direct children, stepping with GetNextSibling so
    ''' expanded subtrees are skipped.
    ''' </summary>
    Private Function FindSkipListItemLevel0(ByVal nde As Node) As NodeSkipListItem
        Dim chldskItem As NodeSkipListItem
        'the nde forced as child must match the filter 
        If m_filter IsNot Nothing AndAlso Not m_filter.Match(nde) Then
            Return Nothing
        End If
        chldskItem = m_rootNode.FirstChild
        While chldskItem IsNot Nothing
            If Object.ReferenceEquals(chldskItem.Nde, nde) Then
                Return chldskItem
            End If
            chldskItem = chldskItem.GetNextSibling()
        End While
        Return Nothing
    End Function
    ''' <summary>
    ''' expand or collapse node if ExpandNode Return True
    ''' </summary>
    ''' <param name="rowIdx"></param>
    ''' <returns>if succsessfull return true if node is expanded or false if node is coollapsed</returns>
    ''' <remarks></remarks>
    Public Function ExpandOrCollapseRow(ByVal rowIdx As Integer) As StateAfter
        Dim skItem As NodeSkipListItem

        skItem = FindSkipListItem(rowIdx)
        ' The flag is switched before reloading because both Reload methods act only when it
        ' already holds the new state.
        If skItem.IsExpanded Then
            skItem.IsExpanded = False
            ReloadCollapsedNode(skItem)
            Return StateAfter.collapsed
        Else
            skItem.IsExpanded = True
            ReloadExpandedNode(skItem)
            Return StateAfter.expanded
        End If

    End Function

    Public ReadOnly Property RowIsExpanded(ByVal rowIdx As Integer) As Boolean
        Get
            Dim result As Boolean
            Dim skItem As NodeSkipListItem

            skItem = FindSkipListItem(rowIdx)
            result = skItem.IsExpanded
            Return result
        End Get

    End Property

    ''' <summary>
    ''' Raised from NodeTreeView.AfterNodeChildsLoaded. A node with no row triggers a full Rebuild
    ''' and one more lookup; if it still has no row, the event is ignored.
    ''' </summary>
    Private Sub m_view_NodeChildsLoaded(ByVal nde As Node) Handles m_view.NodeChildsLoaded
        Dim skItem As NodeSkipListItem

        skItem = FindSkipListItem(nde)
        If skItem Is Nothing Then
            Rebuild()
            skItem = FindSkipListItem(nde) 'recheck
            If skItem Is Nothing Then
                Return
            End If
        End If
        ReloadExpandedNode(skItem)
    End Sub

    Protected Sub ReloadExpandedNode(ByVal skItem As NodeSkipListItem)
        If skItem.IsExpanded Then
            Dim nextSameLevel As NodeSkipListItem
            Dim rowId As Integer
            Dim rowOffset As Integer
            Dim range As NodeSkipListItemRange

            rowId = skItem.RowId + 1
            ' Taken before ProcessNode, which relinks skItem and resets the LastChild that
            ' GetNextSibling relies on.
            nextSameLevel = skItem.GetNextSibling()
            ' Passing skItem reuses the existing item, so its RowId stays and only its child rows
            ' are regenerated.
            range = ProcessNode(skItem.Nde, rowId, skItem.Parent, skItem)
            NodeSkipListItem.Link(range.LastNode, nextSameLevel)
            'Update Offset to show added rows
            If nextSameLevel IsNot Nothing Then
                ' Number of rows added, less the child rows that were there. Example: skItem at 4
                ' with three children leaves rowId at 8, so a next row at 5 moves by 3 to 8, and
                ' one at 8, after three earlier child rows, stays.
                rowOffset = rowId - nextSameLevel.RowId
                nextSameLevel.AddRowOffset(rowOffset)
                m_rowCnt += rowOffset
            Else
                m_rowCnt = range.LastNode.RowId + 1
            End If
            RekeySelection()
        End If
    End Sub

    Protected Sub ReloadCollapsedNode(ByVal skItem As NodeSkipListItem)
        If Not skItem.IsExpanded Then
            Dim nextSameLevel As NodeSkipListItem
            Dim rowOffset As Integer

            nextSameLevel = skItem.GetNextSibling()
            ' Linking past the child rows hides them; the child items themselves are not touched.
            NodeSkipListItem.Link(skItem, nextSameLevel)
            ' skItem no longer has child rows, so GetNextSibling must not go on from its hidden last
            ' child, whose NextItem may be a row removed since.
            skItem.FirstChild = Nothing
            skItem.LastChild = Nothing
            'update rowcnt
            If nextSameLevel IsNot Nothing Then
                ' Example: skItem at 4 and the next item at 8 give -3, so the next item becomes
                ' row 5.
                rowOffset = skItem.RowId - nextSameLevel.RowId + 1
                nextSameLevel.AddRowOffset(rowOffset)
                m_rowCnt += rowOffset
            Else
                m_rowCnt = skItem.RowId + 1
            End If
            RekeySelection()
        End If
    End Sub

    ''' <summary>
    ''' searches for row idx which are to be hidden and hides it
    ''' </summary>
    ''' <param name="filter"></param>
    ''' <remarks></remarks>
    Public Sub ApplyFilter(ByVal filter As NodeFilter)
        ' A filter change rebuilds the whole list, keeping expansion and selection by node.
        m_filter = filter
        Rebuild()
    End Sub

    Public Sub ApplyFilterEnabled(ByVal filter As NodeFilter)
        Me.m_EnabledFilter = filter
        ApplyFilterEnabled()
    End Sub

    ''' <summary>
    ''' Parents come before their children in row order. A matching child therefore sets its parent
    ''' enabled after the parent's own check, and the parent stays enabled. Only the direct parent
    ''' is affected. With no filter, every row is enabled.
    ''' </summary>
    Protected Sub ApplyFilterEnabled()
        Dim nextItem As NodeSkipListItem
        nextItem = m_rootNode
        While nextItem IsNot Nothing
            If m_EnabledFilter Is Nothing Then
                nextItem.IsEnabled = True
            Else
                nextItem.IsEnabled = m_EnabledFilter.Match(nextItem.Nde)
                If nextItem.IsEnabled And nextItem.Parent IsNot Nothing Then
                    nextItem.Parent.IsEnabled = True
                End If
            End If
            nextItem = nextItem.NextItem
        End While
    End Sub

    ''' <summary>
    ''' Searches for node where colIdx containes searchstring searchStr. If found, all seachtreffer are selected
    ''' </summary>
    ''' <param name="searchStr"></param>
    ''' <param name="colIdx"></param>
    Public Sub SearchAndSelectNodes(ByVal searchStr As String, ByVal colIdx As Integer)
        Dim nextItem As NodeSkipListItem
        nextItem = m_rootNode

        ' Integer.MaxValue as the max level means nodes of every depth are tested. Matching is
        ' case-insensitive, and hits are added to the current selection, which is not cleared.
        Dim filter As New StringNodeFilter(colIdx, searchStr, Integer.MaxValue)
        While nextItem IsNot Nothing

            If Not nextItem.IsSelected AndAlso filter.Match(nextItem.Nde) Then
                nextItem.IsSelected = True
                m_selectedItems.Add(nextItem.RowId, nextItem)
            End If
            nextItem = nextItem.NextItem
        End While

    End Sub

    Public Sub Sort(ByVal sorter As NodeSorter)
        m_sorter = sorter
        Rebuild()
    End Sub

    ''' <summary>
    ''' Unlike StringNodeFilter, the test is a case-sensitive substring check. A new search starts
    ''' at the root row itself. A continued search starts after the first selected item, or after
    ''' the root when nothing is selected. The hit becomes the only selection.
    ''' </summary>
    Public Function SearchNext(ByVal needle As String, ByVal colIdx As Integer, ByVal first As Boolean) As NodeSkipListItem
        Dim nextItem As NodeSkipListItem

        If first Then
            nextItem = m_rootNode
        Else
            nextItem = GetFirstSelectedNode()
            If nextItem Is Nothing Then
                nextItem = m_rootNode
            End If
            nextItem = nextItem.NextItem
        End If

        While nextItem IsNot Nothing
            Dim vstr As String
            vstr = Convert.ToString(nextItem.Nde.GetValue(colIdx))
            If vstr.Contains(needle) Then
                SelectNode(nextItem)
                Return nextItem
            End If
            nextItem = nextItem.NextItem
        End While
        Return Nothing
    End Function

    Public Sub SortAndFilter(ByVal sorter As NodeSorter, ByVal filter As NodeFilter)
        m_sorter = sorter
        m_filter = filter
        Rebuild()
    End Sub

    ''' <summary>
    ''' Reloads from the view after a sorter or filter change. Expanded nodes (the root excluded)
    ''' and selected nodes are remembered by node and restored where they still have a row; their
    ''' RowIds may change.
    ''' </summary>
    Public Sub Rebuild()
        'remember expanded items
        Dim nextItem = m_rootNode.NextItem
        Dim expandedItems As New List(Of Node)

        While nextItem IsNot Nothing

            If nextItem.IsExpanded Then
                expandedItems.Add(nextItem.Nde)
            End If
            nextItem = nextItem.NextItem
        End While

        'and selected items
        Dim selItems As Dictionary(Of Integer, NodeSkipListItem)
        selItems = m_selectedItems
        ' The old dictionary is set aside and a new one filled, since the old RowId keys no longer
        ' apply after the reload.
        m_selectedItems = New Dictionary(Of Integer, NodeSkipListItem)
        'rebuild
        LoadSkipList()
        'reload formaly expanded items
        For Each n As Node In expandedItems
            Dim nItem As NodeSkipListItem

            nItem = FindSkipListItem(n)
            If nItem IsNot Nothing Then
                nItem.IsExpanded = True
                ReloadExpandedNode(nItem)
            End If


        Next
        'reload selected nodes

        For Each sl As KeyValuePair(Of Integer, NodeSkipListItem) In selItems
            If sl.Value.IsSelected Then
                Dim nItem As NodeSkipListItem

                nItem = FindSkipListItem(sl.Value.Nde)
                If nItem IsNot Nothing Then
                    nItem.IsSelected = True
                    If Not m_selectedItems.ContainsKey(nItem.RowId) Then
                        m_selectedItems.Add(nItem.RowId, nItem)
                    End If
                End If
            End If

        Next

    End Sub

    Public Sub SelectAll()
        Dim nextItem As NodeSkipListItem
        ' Starts after the root, so the root row is never selected here.
        nextItem = m_rootNode.NextItem
        While nextItem IsNot Nothing

            If Not nextItem.IsSelected Then
                nextItem.IsSelected = True
                If Not m_selectedItems.ContainsKey(nextItem.RowId) Then
                    m_selectedItems.Add(nextItem.RowId, nextItem)
                End If
            End If
            nextItem = nextItem.NextItem
        End While
    End Sub
#End Region

End Class

''' <summary>
'''in einer Row werden alle Zellen in einem View Dargestetllt.
''' Daher sind alle Werte die mit der ID abgefragt werden für die gleiche Zeile, 
'''ausdr+ckcklich aber nicht gleiche ZelldatenBearead hateinheitliche. dnIDs
''' </summary>
Public Class NodeSkipListItem
    Public RowId As Integer
    Public Parent As NodeSkipListItem
    Public FirstChild As NodeSkipListItem
    Public LastChild As NodeSkipListItem
    Public NextItem As NodeSkipListItem
    Public PrevItem As NodeSkipListItem
    Public Nde As Node
    Public IsSelected As Boolean
    Public IsExpanded As Boolean
    Public IsEnabled As Boolean

    ''' <summary>
    ''' rid is ByRef: the item takes the current number and advances it, which is how ProcessNode
    ''' counts rows. New items start enabled and collapsed.
    ''' </summary>
    Public Sub New(ByRef rid As Integer, ByVal n As Node)
        RowId = rid
        rid += 1
        Nde = n
        IsEnabled = True
    End Sub
    ''' <summary>
    ''' Either side may be Nothing and only the other side is updated, so passing Nothing as itm2
    ''' ends the list at itm1.
    ''' </summary>
    Public Shared Sub Link(ByVal itm1 As NodeSkipListItem, ByVal itm2 As NodeSkipListItem)
        If itm1 IsNot Nothing Then
            itm1.NextItem = itm2
        End If
        If itm2 IsNot Nothing Then
            itm2.PrevItem = itm1
        End If
    End Sub

    ''' <summary>
    ''' this modifies in offset Property
    ''' </summary>
    ''' <param name="offset"></param>
    ''' <remarks></remarks>
    Public Sub AddRowOffset(ByVal offset As Integer)
        ' Shifts this item and every item after it to the end of the list; an offset of zero
        ' returns without walking.
        Dim nextItem As NodeSkipListItem

        If offset = 0 Then
            Exit Sub
        End If

        nextItem = Me
        While nextItem IsNot Nothing
            nextItem.RowId += offset

            nextItem = nextItem.NextItem
        End While
    End Sub

    ''' <summary>
    ''' Gets the next sibling Node of current Item (Skiplistitem must have valid lastchild)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNextSibling() As NodeSkipListItem
        ' Without a LastChild, the next item is returned as is. Otherwise the walk starts after
        ' LastChild and skips deeper items, the last child's descendants. It returns the first
        ' item at this level or higher, which may belong to an ancestor's later sibling, or
        ' Nothing at the end of the list.
        Dim nextItem As NodeSkipListItem

        If LastChild Is Nothing Then
            Return Me.NextItem
        End If


        nextItem = LastChild.NextItem
        While nextItem IsNot Nothing AndAlso nextItem.Nde.Level > Me.Nde.Level
            nextItem = nextItem.NextItem
        End While
        Return nextItem
    End Function

End Class

''' <summary>
''' FirstNode and LastNode bound a run of linked items; FirstNode is Nothing when ProcessNode reused
''' an existing item.
''' </summary>
Public Class NodeSkipListItemRange
    Public FirstNode As NodeSkipListItem
    Public LastNode As NodeSkipListItem

End Class
