' A dialog for picking classification classes from a tree that loads on demand under the root id
' 100000, with a search window and check boxes that filter by IPC, ECLA, ICO and CPC type. Items
' fetched from IPCList go into m_nodeCache, and tree nodes are always built from that cache. A
' node whose children are not built yet gets a "-99" placeholder child, and expanding it fetches
' the children on a worker thread. Ticking nodes updates m_selectedIpcClasses; in smart mode ticks
' spread to descendants, unticking also clears ancestors, and the result is reduced to the topmost
' classes. A caller sets the public flags and calls SetSelectedItems before showing the form, then
' reads the flags and GetSelectedIpcClasses after OK.
Imports IPCSelect
Imports Common.Diagnostics.ErrorReporting

Public Class FormSelectIPC
    Inherits Common.Forms.SipSimpleForm

#Region "DeklarationenNEU"
    ''' <summary>
    ''' Every item ever fetched, keyed by id. Entries are added only when the key is missing and are
    ''' never replaced, so the first copy of an item wins.
    ''' </summary>
    Private m_nodeCache As SortedDictionary(Of Integer, IPCItem)
    ''' <summary>
    ''' The current selection keyed by id. InitTree reads it to decide which branches open at
    ''' startup, so SetSelectedItems must run before the form loads for those branches to open.
    ''' </summary>
    Private m_selectedIpcClasses As Dictionary(Of Integer, IPCItem)
#End Region

#Region "vars"

    ''' <summary>
    ''' While True, AfterCheck and the type check box handler do nothing, so values set by code do
    ''' not change the selection or rebuild the tree.
    ''' </summary>
    Private doNotCheck As Boolean

    ''' <summary>
    ''' Read in Load to set the type check boxes, and written back from them in btnOk_Click for the
    ''' caller.
    ''' </summary>
    Public ipcSelected As Boolean
    Public eclaSelected As Boolean
    Public icoSelected As Boolean
    Public cpcSelected As Boolean
    ''' <summary>
    ''' When False, the matching check box stays disabled even after LockControls(True).
    ''' </summary>
    Public ipcEnabled As Boolean = True
    Public eclaEnabled As Boolean = True
    Public icoEnabled As Boolean = True
    Public cpcEnabled As Boolean = True
    Private WithEvents m_FormSearch As FormIPCSearch
    ''' <summary>
    ''' The type mask the tree is built with now. The check box handler compares it with the new
    ''' mask to decide which nodes to add or remove.
    ''' </summary>
    Private m_displayedClassTypes As IPCItemType

#End Region

#Region "Properties"
    ''' <summary>
    ''' Backed by the chkSmart check box. It changes how IpcIsSelected, AfterCheck and
    ''' GetSelectedIpcClasses behave.
    ''' </summary>
    Public Property SmartSelect() As Boolean
        Get
            Return chkSmart.Checked
        End Get
        Set(ByVal value As Boolean)
            chkSmart.Checked = value
        End Set
    End Property


#End Region

#Region "Threads"

    Private m_expandThread As Threading.Thread
    Private m_initTreeThread As Threading.Thread

#End Region


    Public Sub New()

        ' Aufruf erforderlich für den Windows Form-Designer.
        InitializeComponent()
        Me.Text = LngSelect.LocalisationDb.GetLng(2392)

        m_nodeCache = New SortedDictionary(Of Integer, IPCItem)
        m_selectedIpcClasses = New Dictionary(Of Integer, IPCItem)
    End Sub


    Private Sub frmSelectIPC_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = Icon.FromHandle(My.Resources.node_tree.GetHicon)
        ' The type check boxes are hidden only when a user is present and the licence is standard.
        If MeGlob.Glob.User IsNot Nothing Then
            If IxsaLix.LicenceInfo.IsStandard Then
                chkIpc.Visible = False
                chkIco.Visible = False
                chkEcla.Visible = False
                chkCpc.Visible = False
            End If
        End If

        ' Setting Checked raises CheckedChanged, and the tree does not exist yet, so the handler
        ' is muted until every box and the type mask are set.
        doNotCheck = True
        chkIpc.Checked = ipcSelected
        chkEcla.Checked = eclaSelected
        chkIco.Checked = icoSelected
        chkCpc.Checked = cpcSelected
        m_displayedClassTypes = GetCheckedTypes()
        chkIpc.Enabled = ipcEnabled
        chkEcla.Enabled = eclaEnabled
        chkIco.Enabled = icoEnabled
        chkCpc.Enabled = cpcEnabled
        doNotCheck = False
        ' StartInitTree disables every control at once, and EndInitTree enables them again while
        ' keeping the ...Enabled flags set above.
        StartInitTree()
    End Sub

    ''' <summary>
    ''' Fetches the subtree below id to the given depth and caches only the ids that are not cached
    ''' yet. It runs on the worker thread during InitTree and on the UI thread when AddIPCNode
    ''' misses the cache.
    ''' </summary>
    Private Sub LoadNodeToCache(ByVal id As Integer, ByVal level As Integer)
        Dim nodes As Dictionary(Of Integer, IPCItem) = IPCList.GetTree(id, level)
        For Each itm As KeyValuePair(Of Integer, IPCItem) In nodes
            If Not m_nodeCache.ContainsKey(itm.Key) Then
                m_nodeCache.Add(itm.Key, itm.Value)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Caches the trees of the given classes and the classes themselves, then returns the ids of
    ''' all their ancestors except the root. InitTree expands exactly those ancestors. Ids shared by
    ''' several classes appear more than once in the result.
    ''' </summary>
    Private Function LoadNodesToCache(ByVal ipcClasses As Dictionary(Of Integer, IPCItem)) As List(Of Integer)
        Dim ids As New List(Of Integer)
        Dim newIds As Dictionary(Of Integer, IPCItem)
        Dim notExpandedIds As New List(Of Integer)

        For Each idItm As KeyValuePair(Of Integer, IPCItem) In ipcClasses
            Dim itm As IPCItem = idItm.Value
            ids.Add(itm.Id)
            notExpandedIds.Add(itm.Id)
        Next
        newIds = IPCList.GetItemsTree(ids)
        For Each itm As KeyValuePair(Of Integer, IPCItem) In newIds
            If Not m_nodeCache.ContainsKey(itm.Key) Then
                m_nodeCache.Add(itm.Key, itm.Value)
            End If
        Next



        For Each itm As KeyValuePair(Of Integer, IPCItem) In ipcClasses
            Dim ipcItm As IPCItem = itm.Value
            If Not m_nodeCache.ContainsKey((ipcItm.Id)) Then
                m_nodeCache.Add(ipcItm.Id, ipcItm)
            End If

        Next
        Dim ret As New List(Of Integer)
        For Each i As Integer In notExpandedIds
            AddParentNodesToList(i, ret)
        Next

        Return ret

    End Function

    ''' <summary>
    ''' Appends the ancestor ids of id, nearest first, and stops at the root 100000. For item 5 with
    ''' parent 4, whose parent 3 hangs under 100000, it adds 4 and then 3. A parent id is added
    ''' before it is checked in the cache, so the last id may be one that is not cached.
    ''' </summary>
    Private Sub AddParentNodesToList(ByVal id As Integer, ByVal list As List(Of Integer))
        Dim itm As IPCItem = Nothing
        If m_nodeCache.TryGetValue(id, itm) Then
            Dim parId As Integer = itm.ParId
            If parId = 100000 Then
                Return
            End If
            list.Add(itm.ParId)
            While m_nodeCache.TryGetValue(parId, itm)
                parId = itm.ParId
                If parId = 100000 Then
                    Return
                End If
                list.Add(itm.ParId)
            End While
        End If
    End Sub

#Region "TreeView Handling"




    ''' <summary>
    ''' Each checked box adds its type value once, and with no box checked the result is NONE. The
    ''' result is used as a mask with And everywhere else.
    ''' </summary>
    Private Function GetCheckedTypes() As IPCItemType
        Dim t As IPCItemType = IPCItemType.NONE
        If chkIpc.Checked Then
            t += IPCItemType.IPC
        End If
        If chkEcla.Checked Then
            t += IPCItemType.ECLA
        End If
        If chkIco.Checked Then
            t += IPCItemType.ICO
        End If
        If chkCpc.Checked Then
            t += IPCItemType.CPC
        End If
        Return t
    End Function

    ''' <summary>
    ''' Looks up id in the cache and loads it, with one level below, on the calling thread if it is
    ''' missing. An item that is still missing raises "node not cached".
    ''' </summary>
    Private Sub AddIPCNode(ByVal id As Integer, ByVal nodeList As TreeNodeCollection, ByVal level As Integer, ByVal ipcTypes As IPCItemType, Optional ByVal expandedIds As List(Of Integer) = Nothing)
        Dim itm As IPCItem = Nothing

        If m_nodeCache.TryGetValue(id, itm) Then
            AddNodeToList(itm, nodeList, level, ipcTypes, expandedIds)
        Else
            LoadNodeToCache(id, 1)
            If m_nodeCache.TryGetValue(id, itm) Then
                AddNodeToList(itm, nodeList, level, ipcTypes, expandedIds)
            Else
                Throw New Exception("node not cached")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds a node only if its type matches ipcTypes, or if it is the root. The node is keyed by
    ''' the id as text, so Nodes.Item(id.ToString) finds it later. Children are built when the node
    ''' is in expandedIds or when level &gt; 0. Otherwise a "-99" placeholder stands in for them if
    ''' ChildTypes matches. EndInitTree passes level 1 with the root expanded, so the root's
    ''' children are built with level 0, and each of them gets only a placeholder unless it is
    ''' expanded too.
    ''' </summary>
    Public Sub AddNodeToList(ByVal ipcItem As IPCItem, ByVal nodeList As TreeNodeCollection, ByVal level As Integer, ByVal ipcTypes As IPCItemType, Optional ByVal expandedIds As List(Of Integer) = Nothing)
        If CType(ipcItem.Type And ipcTypes, Integer) > 0 Or ipcItem.Id = 100000 Then
            Dim ipcNde As TreeNode = nodeList.Add(ipcItem.Id.ToString, ipcItem.Text)
            ipcNde.Tag = ipcItem
            Dim expand As Boolean = False
            If Not expandedIds Is Nothing Then
                expand = expandedIds.Contains(ipcItem.Id)
            End If

            If Not expand Then
                If ContainsValidChild(ipcItem, ipcTypes) Then
                    ipcNde.Nodes.Add("-99", LngSelect.LocalisationDb.GetLng(2310))
                End If
            End If

            ' In smart mode a node also counts as selected through an ancestor. The check is set
            ' under doNotCheck, so building the tree does not change the selection.
            If IpcIsSelected(ipcItem) Then
                doNotCheck = True
                ipcNde.Checked = True
                doNotCheck = False
            End If
            ' Type value 12 is coloured blue, the same as CPC.
            If ipcItem.Type = IPCItemType.CPC Or ipcItem.Type = 12 Then
                ipcNde.ForeColor = Color.Blue
            ElseIf ipcItem.Type = IPCItemType.ECLA Then
                ipcNde.ForeColor = Color.DarkViolet
            ElseIf ipcItem.Type = IPCItemType.ICO Then
                ipcNde.ForeColor = Color.Green
            Else
                ipcNde.ForeColor = Color.Black
            End If

            If expand Or level > 0 Then
                For Each c As Integer In ipcItem.ChildList
                    AddIPCNode(c, ipcNde.Nodes, level - 1, ipcTypes, expandedIds)
                Next
                If expand Then
                    ipcNde.Expand()
                End If
            End If

        End If

    End Sub

    Private Sub RemoveAddedNodes(ByVal nde As TreeNode)
        Dim id As Integer = Convert.ToInt32(nde.Name)
        If m_selectedIpcClasses.ContainsKey(id) Then
            m_selectedIpcClasses.Remove(id)
        End If
        For Each itm As TreeNode In nde.Nodes
            RemoveAddedNodes(itm)
        Next


    End Sub
    ''' <summary>
    ''' True when the item's ChildTypes mask shares any bit with t, which means a placeholder is
    ''' worth adding.
    ''' </summary>
    Private Function ContainsValidChild(ByVal ipc As IPCItem, ByVal t As IPCItemType) As Boolean
        If CType(ipc.ChildTypes And t, Integer) > 0 Then
            Return True
        End If
        Return False
    End Function

    Private Function GetSortedNodeList(ByVal idLst() As Integer) As IPCItem()
        Dim nodes As New List(Of IPCItem)
        Dim nodeSorter As New IPCItemSorter
        Dim itm As IPCItem
        Dim lst() As IPCItem = New IPCItem() {}
        Dim lookup As Dictionary(Of Integer, IPCItem) = New Dictionary(Of Integer, IPCItem)
        lookup = IPCList.GetItemsById(idLst.ToArray)
        itm = Nothing
        For Each id As Integer In idLst
            If lookup.TryGetValue(id, itm) Then

                nodes.Add(itm)
            End If
        Next
        lst = nodes.ToArray
        nodeSorter.SortIPCList(lst)
        Return lst
    End Function

#End Region

    ''' <summary>
    ''' The expand is not cancelled, so the node opens showing the placeholder text until EndExpand
    ''' replaces it.
    ''' </summary>
    Private Sub ipcTree_BeforeExpand(sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles ipcTree.BeforeExpand
        ExpandNode(e.Node)
    End Sub

    Private Sub ExpandNode(ByVal nde As TreeNode)
        ' Only nodes that still hold the placeholder start a fetch. Nodes whose children are
        ' already built just open.
        If nde.Nodes.ContainsKey("-99") Then
            Dim fakeNde As TreeNode = nde.Nodes.Item("-99")
            If nde.Level + 1 = fakeNde.Level Then
                m_expandThread = New Threading.Thread(AddressOf BeginExpand)
                m_expandThread.Name = "FormSelectIPC::BeginExpand"
                m_expandThread.Start(nde)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Runs on a worker thread. Only the items are fetched here; the cache and the TreeView must be
    ''' changed on the UI thread, so both are marshalled there.
    ''' </summary>
    Private Sub BeginExpand(ByVal nde As TreeNode)
        ' If the fetch fails, the error is reported and the placeholder stays, so the node can be
        ' collapsed and expanded again to retry.
        Try
            Dim ipc As IPCSelect.IPCItem = TryCast(nde.Tag, IPCItem)
            Dim nodes As Dictionary(Of Integer, IPCItem) = IPCList.GetTree(ipc.Id, 2)
            If ipcTree.InvokeRequired Then
                ipcTree.Invoke(New MethodInvoker(Sub()
                                                     AddIpcToCache(nodes)
                                                     EndExpand(nde)
                                                 End Sub))
            Else
                AddIpcToCache(nodes)
                EndExpand(nde)
            End If
        Catch ex As Exception
            ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the placeholder and builds each child at level 0 with the type mask current at that
    ''' moment. Each child gets its own placeholder if it has matching children.
    ''' </summary>
    Private Sub EndExpand(ByVal nde As TreeNode)
        nde.Nodes.Clear()
        Dim itm As IPCItem = TryCast(nde.Tag, IPCItem)
        For Each i As Integer In itm.ChildList
            AddIPCNode(i, nde.Nodes, 0, m_displayedClassTypes)
        Next
    End Sub


    ''' <summary>
    ''' The drag data holds a one-element Integer array under the format "ipclist", taken from the
    ''' node's key, which is the item id.
    ''' </summary>
    Private Sub ipcTree_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles ipcTree.ItemDrag
        Try
            Dim obj As New DataObject

            Dim lst() As Integer = New Integer() {Convert.ToInt32(e.Item.Name)}
            obj.SetData("ipclist", lst)

            DoDragDrop(obj, DragDropEffects.All)
        Catch ex As Exception
            ReportError(ex)
        End Try
    End Sub

    Private Sub ipcTree_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles ipcTree.AfterCheck
        If doNotCheck Then
            Return
        End If

        Dim checked As Boolean = e.Node.Checked

        ' The dragged node itself is stored or removed first, whether or not smart mode is on.
        UpdateNodeChecked(e.Node, checked)

        ' The cascade runs under doNotCheck, so the Checked changes it makes do not raise this
        ' handler again for every node.
        If SmartSelect Then
            doNotCheck = True
            CheckChildNodes(e.Node, checked)
            If Not checked Then
                UncheckParent(e.Node)
            End If

            doNotCheck = False
        End If


    End Sub

    ''' <summary>
    ''' Starts at the node itself and walks up to the top node, unticking each node and removing it
    ''' from the selection. In smart mode this stops a ticked ancestor from still implying the
    ''' unticked branch.
    ''' </summary>
    Private Sub UncheckParent(ByVal inNode As TreeNode)
        Dim nde As TreeNode = inNode
        Do While Not nde Is Nothing
            Dim ipc As IPCItem = TryCast(nde.Tag, IPCItem)
            m_selectedIpcClasses.Remove(ipc.Id)
            nde.Checked = False
            UpdateNodeChecked(nde, False)
            nde = nde.Parent
        Loop

    End Sub

    ''' <summary>
    ''' Sets the state on the node and on every tree node below it, placeholders included.
    ''' Placeholders have no IPCItem tag, so UpdateNodeChecked skips them. Children not built yet
    ''' are not touched.
    ''' </summary>
    Private Sub CheckChildNodes(ByVal nde As TreeNode, ByVal checked As Boolean)
        nde.Checked = checked
        UpdateNodeChecked(nde, checked)
        For Each cde As TreeNode In nde.Nodes
            CheckChildNodes(cde, checked)
        Next
    End Sub

    Private Sub btnFind_Click(sender As System.Object, e As System.EventArgs) Handles btnFind.Click
        Try
            ' Blank or whitespace-only text starts no search. The button stays disabled until
            ' SearchFinished enables it again.
            If txtFind.Text.Trim.Length = 0 Then Exit Sub
            btnFind.Enabled = False
            ' The search window is created once, reused for later searches, and shown as owned by
            ' this form.
            If m_FormSearch Is Nothing Then
                m_FormSearch = New FormIPCSearch
                m_FormSearch.CreateHandle()
            End If
            If Not m_FormSearch.Visible Then
                m_FormSearch.Show(Me)
            End If

            m_FormSearch.StartSearch(txtFind.Text)
        Catch ex As Exception
            ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The event may be raised off the UI thread, so the button change is marshalled through
    ''' Invoke.
    ''' </summary>
    Private Sub mFormSearch_SearchFinished() Handles m_FormSearch.SearchFinished
        If btnFind.InvokeRequired Then
            btnFind.Invoke(New MethodInvoker(Sub() Invoke_BtnFindEnabled(True)))
        Else
            Invoke_BtnFindEnabled(True)
        End If
    End Sub

    Private Sub Invoke_BtnFindEnabled(ByVal enable As Boolean)
        btnFind.Enabled = True
    End Sub

    ''' <summary>
    ''' Opens the tree down to the found item and ticks it. Ticking a type check box raises
    ''' CheckedChanged, which adds the nodes of that type before the path is walked.
    ''' </summary>
    Private Sub mFormSearch_ItemSelected(ByVal itm As IPCSelect.IPCItem) Handles m_FormSearch.ItemSelected
        Try
            Dim parId As Integer = itm.Id
            If CInt(itm.Type And IPCItemType.IPC) = IPCItemType.IPC And Not chkIpc.Checked Then
                chkIpc.Checked = True
            End If
            If CInt(itm.Type And IPCItemType.ECLA) = IPCItemType.ECLA And Not chkEcla.Checked Then
                chkEcla.Checked = True
            End If
            If CInt(itm.Type And IPCItemType.ICO) = IPCItemType.ICO And Not chkIco.Checked Then
                chkIco.Checked = True
            End If
            If CInt(itm.Type And IPCItemType.CPC) = IPCItemType.CPC And Not chkCpc.Checked Then
                chkCpc.Checked = True
            End If
            ' The walk below needs every ancestor and all of their children in the cache. It
            ' fetches the ancestors first, then all missing children in one call.
            Dim parents As Dictionary(Of Integer, IPCItem) = IPCList.GetAllParents(itm.Id)
            AddIpcToCache(parents)
            Dim node As TreeNode
            Dim ipcItm As IPCItem = Nothing
            Dim ipcItemStack As New Stack(Of IPCItem)
            Dim idListToLoad As New List(Of Integer)
            ' Pushes the item and then each ancestor until the root or an uncached id. For item 7
            ' under 6 under 100000, the stack holds 7 and then 6, so 6 is popped first.
            While Not parId = 100000
                If Not m_nodeCache.TryGetValue(parId, ipcItm) Then
                    Exit While
                End If
                ipcItemStack.Push(ipcItm)
                parId = ipcItm.ParId
                For Each idFromChildLst As Integer In ipcItm.ChildList
                    If Not m_nodeCache.ContainsKey(idFromChildLst) Then
                        idListToLoad.Add(idFromChildLst)
                    End If
                Next
            End While
            Dim childItems As Dictionary(Of Integer, IPCItem) = IPCList.GetItemsById(idListToLoad.ToArray)
            AddIpcToCache(childItems)
            If ipcTree.Nodes.Count = 0 Then
                MsgBox("Please wait while the list is loaded")
            End If
            node = ipcTree.Nodes.Item(0)
            node.Expand()
            ' Walks down from the top node by key, one popped item per level. At each level it
            ' replaces a placeholder with the real children, or adds only the children that are
            ' missing, and then opens the node.
            Do While ipcItemStack.Count > 0
                ipcItm = ipcItemStack.Pop
                node = node.Nodes.Item(ipcItm.Id.ToString)
                If ipcItm.Id = DirectCast(node.Tag, IPCItem).Id Then
                    If node.Nodes.ContainsKey("-99") Then
                        node.Nodes.Clear()
                    End If
                    For Each childId As Integer In ipcItm.ChildList
                        If node.Nodes.ContainsKey(childId.ToString) Then

                        Else
                            AddIPCNode(childId, node.Nodes, 0, m_displayedClassTypes)
                        End If
                    Next
                    node.Expand()
                Else
                    Throw New Exception
                End If
            Loop
            ' Setting Checked raises AfterCheck with doNotCheck False, so the found item is added
            ' to the selection, and in smart mode its descendants too.
            ipcTree.SelectedNode = node
            node.Checked = True
        Catch ex As Exception
            ReportError(ex)
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub ExpandAllParents(ByVal inNode As TreeNode)
        Dim nde As TreeNode = inNode.Parent
        Do While Not nde Is Nothing
            nde.Expand()
            nde = nde.Parent
        Loop
    End Sub

    ''' <summary>
    ''' Rebuilds the tree at once on the UI thread with only the root expanded and nothing ticked.
    ''' </summary>
    Private Sub btnClear_Click(sender As System.Object, e As System.EventArgs) Handles btnClear.Click
        m_selectedIpcClasses.Clear()
        EndInitTree(New List(Of Integer))
    End Sub

    ''' <summary>
    ''' Copies the type check box states back into the public fields before closing, so the caller
    ''' can read them.
    ''' </summary>
    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click
        SmartSelect = chkSmart.Checked
        ipcSelected = chkIpc.Checked
        eclaSelected = chkEcla.Checked
        icoSelected = chkIco.Checked
        cpcSelected = chkCpc.Checked
        SetNodeSelection()
        If SmartSelect Then
            SetSmartSelect()
        End If
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub SetNodeSelection()

    End Sub

    Private Sub SetSmartSelect()

    End Sub

    ''' <summary>
    ''' Hides the form instead of closing it, with the result set to Cancel.
    ''' </summary>
    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub txtFind_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtFind.KeyDown
        If e.KeyCode = Keys.Enter Then
            btnFind_Click(btnFind, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' One handler for all four type boxes. It acts only after the tree exists, which means the
    ''' single top node is in place.
    ''' </summary>
    Private Sub chkCPC_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkIco.CheckedChanged, chkCpc.CheckedChanged, chkEcla.CheckedChanged, chkIpc.CheckedChanged
        If Not doNotCheck Then
            If Not ipcTree Is Nothing And ipcTree.Nodes.Count = 1 Then
                Dim newTypes As IPCItemType = GetCheckedTypes()
                ShowMissingNodes(ipcTree.Nodes(0), m_displayedClassTypes, newTypes)
                m_displayedClassTypes = newTypes
            End If

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the tree in place for a new type mask. Tagged children that do not match ipcType
    ''' are removed, and the rest are walked recursively. Children that are cached and matched only
    ''' the new mask are appended at level 0. For example, going from IPC to IPC plus CPC keeps the
    ''' IPC nodes and adds the cached CPC children after them.
    ''' </summary>
    Private Sub ShowMissingNodes(ByVal nde As TreeNode, ByVal ipcTypeOld As IPCItemType, ByVal ipcType As IPCItemType)
        Dim ipc As IPCItem = TryCast(nde.Tag, IPCItem)

        ' Runs backwards so that Remove does not shift the indexes still to be visited.
        ' Placeholders have no IPCItem tag and are left alone.
        For i As Integer = nde.Nodes.Count - 1 To 0 Step -1
            Dim cde As TreeNode = nde.Nodes.Item(i)
            Dim cIpc As IPCItem = TryCast(cde.Tag, IPCItem)
            If Not cIpc Is Nothing Then
                If (cIpc.Type And ipcType) = 0 Then
                    cde.Remove()
                Else
                    ShowMissingNodes(cde, ipcTypeOld, ipcType)
                End If
            End If
        Next
        For Each id As Integer In ipc.ChildList
            Dim ct As IPCItem = Nothing
            If m_nodeCache.TryGetValue(id, ct) Then
                If (ct.Type And ipcTypeOld) = 0 Then
                    If CInt(ct.Type And ipcType) > 0 Then
                        AddIPCNode(id, nde.Nodes, 0, ipcType)
                    End If
                End If
            Else
                ' nicht geladene Knoten ignorieren
            End If
        Next
    End Sub

    ''' <summary>
    ''' A value of Nothing means only the id is known, so those items are fetched by id. Ids that
    ''' the fetch does not return are left out of the selection. Items that are given are cached and
    ''' selected as they are, and the first entry for an id wins.
    ''' </summary>
    Public Sub SetSelectedItems(selectedItems As Dictionary(Of Integer, IPCItem))
        Dim ids As New List(Of Integer)
        Dim lookup As Dictionary(Of Integer, IPCItem)
        For Each itm In selectedItems
            Dim _IPCItem As IPCItem = itm.Value
            If _IPCItem Is Nothing Then
                ids.Add(itm.Key)
            Else
                If Not m_nodeCache.ContainsKey(itm.Key) Then
                    m_nodeCache.Add(itm.Key, itm.Value)
                End If
                If Not m_selectedIpcClasses.ContainsKey(itm.Key) Then
                    m_selectedIpcClasses.Add(itm.Key, itm.Value)
                End If

            End If
        Next
        lookup = IPCList.GetItemsById(ids.ToArray)
        AddIpcToCache(lookup)
        ' Hinzufügen der Unbekannten Knoten
        For Each itm As KeyValuePair(Of Integer, IPCItem) In lookup
            If Not m_selectedIpcClasses.ContainsKey(itm.Key) Then
                m_selectedIpcClasses.Add(itm.Key, itm.Value)
            End If
        Next
    End Sub

    ''' <summary>
    ''' In smart mode the result keeps only the topmost classes. For a parent A and its child B,
    ''' both selected, A is returned alone in either order. If B comes first, adding A removes B. If
    ''' A comes first, B is skipped because its parent is already in the list. Otherwise the result
    ''' is a copy of the selection.
    ''' </summary>
    Public Function GetSelectedIpcClasses() As Dictionary(Of Integer, IPCItem)
        If SmartSelect Then
            Dim lst As New Dictionary(Of Integer, IPCItem)
            For Each itm As KeyValuePair(Of Integer, IPCItem) In m_selectedIpcClasses
                If Not ParentInList(itm.Value, lst) Then
                    RemoveChildsFromList(itm.Value, lst)
                    lst.Add(itm.Value.Id, itm.Value)
                End If
            Next
            Return lst
        Else
            Return New Dictionary(Of Integer, IPCItem)(m_selectedIpcClasses)
        End If

    End Function
    ''' <summary>
    ''' Removes all cached descendants of x, recursively. Descendants below an uncached child are
    ''' not reached.
    ''' </summary>
    Private Sub RemoveChildsFromList(ByVal x As IPCItem, ByVal list As Dictionary(Of Integer, IPCItem))
        For Each i As Integer In x.ChildList
            Dim itm As IPCItem = Nothing
            If m_nodeCache.TryGetValue(i, itm) Then
                RemoveChildsFromList(itm, list)
                list.Remove(i)
            End If
        Next
    End Sub
    Private Function ParentInList(ByVal x As IPCItem, ByVal list As Dictionary(Of Integer, IPCItem))
        ' The walk stops at the first ancestor that is not cached.
        Dim par As IPCItem = Nothing
        m_nodeCache.TryGetValue(x.ParId, par)
        Do Until par Is Nothing
            If list.ContainsKey(par.Id) Then
                Return True
            Else
                If Not m_nodeCache.TryGetValue(par.ParId, par) Then
                    par = Nothing
                End If
            End If
        Loop


        Return False
    End Function

#Region "Threaded Treeview Handling"

    ''' <summary>
    ''' Controls stay disabled until EndInitTree runs, so the tree cannot be used while the worker
    ''' fills the cache. If InitTree fails, they stay disabled.
    ''' </summary>
    Private Sub StartInitTree()
        LockControls(False)

        m_initTreeThread = New Threading.Thread(AddressOf InitTree)
        m_initTreeThread.Name = "FormSelectIPC_LoadTree"
        m_initTreeThread.Start()
    End Sub

    Private Sub LockControls(enabled As Boolean)
        ipcTree.Enabled = enabled
        btnFind.Enabled = enabled
        txtFind.Enabled = enabled
        btnClear.Enabled = enabled
        chkCpc.Enabled = enabled And cpcEnabled
        chkIpc.Enabled = enabled And ipcEnabled
        chkEcla.Enabled = enabled And eclaEnabled
        chkIco.Enabled = enabled And icoEnabled
        chkSmart.Enabled = enabled
    End Sub

    ''' <summary>
    ''' Loads the root with one level, the trees of the selected classes and one level below each of
    ''' their ancestors. It then builds the tree on the UI thread.
    ''' </summary>
    Private Sub InitTree()
        Dim expandedIds As List(Of Integer)
        Try
            LoadNodeToCache(100000, 1)
            expandedIds = LoadNodesToCache(m_selectedIpcClasses)

            For Each itm As Integer In expandedIds
                LoadNodeToCache(itm, 1)
            Next

            If ipcTree.InvokeRequired Then
                ipcTree.Invoke(New MethodInvoker(Sub() EndInitTree(expandedIds)))
            Else
                EndInitTree(expandedIds)
            End If
        Catch ex As Exception
            ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the root to the expanded ids, so the root always opens. BeginUpdate and EndUpdate hold
    ''' off redrawing while the nodes are added.
    ''' </summary>
    Private Sub EndInitTree(expandedIds As List(Of Integer))
        ipcTree.Nodes.Clear()
        expandedIds.Add(100000)
        ipcTree.BeginUpdate()
        AddIPCNode(100000, ipcTree.Nodes, 1, m_displayedClassTypes, expandedIds)
        ipcTree.EndUpdate()
        LockControls(True)
    End Sub

    ''' <summary>
    ''' Keeps the entry already cached for any id that is present.
    ''' </summary>
    Private Sub AddIpcToCache(ipcClasses As Dictionary(Of Integer, IPCItem))
        For Each itm As KeyValuePair(Of Integer, IPCItem) In ipcClasses
            If Not m_nodeCache.ContainsKey(itm.Key) Then
                m_nodeCache.Add(itm.Key, itm.Value)
            End If
        Next
    End Sub

    ''' <summary>
    ''' In smart mode a node is selected if any cached ancestor is selected, found by recursing up
    ''' the parent chain. When nothing matches, the function returns the default False.
    ''' </summary>
    Private Function IpcIsSelected(ipcItem As IPCItem) As Boolean
        If m_selectedIpcClasses.ContainsKey(ipcItem.Id) Then
            Return True
        Else
            If SmartSelect Then
                Dim parent As IPCItem = Nothing
                If m_nodeCache.TryGetValue(ipcItem.ParId, parent) Then
                    Return IpcIsSelected(parent)
                End If
            End If

        End If
    End Function

    ''' <summary>
    ''' Mirrors a node's check state into m_selectedIpcClasses. Adding an id twice and removing an
    ''' absent id both do nothing.
    ''' </summary>
    Private Sub UpdateNodeChecked(node As TreeNode, isChecked As Boolean)
        Dim ipc As IPCItem = TryCast(node.Tag, IPCItem)
        If Not ipc Is Nothing Then
            If isChecked Then
                If Not m_selectedIpcClasses.ContainsKey(ipc.Id) Then
                    m_selectedIpcClasses.Add(ipc.Id, ipc)
                End If
            Else
                If m_selectedIpcClasses.ContainsKey(ipc.Id) Then
                    m_selectedIpcClasses.Remove(ipc.Id)
                End If
            End If
        End If
    End Sub

#End Region


End Class
