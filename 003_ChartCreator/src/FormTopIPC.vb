' Shows a classification tree that is loaded lazily from IPCList into a shared cache, lets the
' user check items, and hands the checked items to listeners through AddToSearch. On Load, a
' background thread fetches the root and the ancestors of already selected items, then Invokes
' onto the UI thread to build nodes. Expanding a node that still holds the "-99" placeholder
' starts another thread that fetches two levels and rebuilds its children. m_nodeCache must hold
' an id before AddIPCNode is called for it. m_selectedIpcClasses follows user checks through
' AfterCheck, and the doNotCheck flag keeps programmatic checks out of it. The lstTopIpc grid can
' locate a row in the tree, add rows to the search, export rows, or request another level or range
' through the IpcLvlChanged events.
Imports System.Threading
Imports LngSelect
Imports VelneZa
Imports Common.Controls
Imports Common.Diagnostics
Imports VelneZa.Analyse
Imports IPCSelect
Imports Common.Forms

Public Class FormTopIpc
    Inherits SipSimpleForm

    ''' <summary>
    ''' Items keyed by id, read by every tree-building method. An entry is added only when its key
    ''' is absent and is never removed, so the first copy fetched for an id stays.
    ''' </summary>
    Private m_nodeCache As SortedDictionary(Of Integer, IPCItem)
    ''' <summary>
    ''' Ids the user checked, or SelectIpcId marked. OK reads it, AddNodeToList uses it to restore
    ''' check marks when nodes are rebuilt, and InitTree uses it to find ancestors to expand.
    ''' </summary>
    Private m_selectedIpcClasses As Dictionary(Of Integer, IPCItem)
    ''' <summary>
    ''' Type mask the current tree was built with; chkCPC_CheckedChanged compares it with the new
    ''' mask to decide which nodes to add, then replaces it.
    ''' </summary>
    Private m_displayedClassTypes As IPCItemType
    ''' <summary>
    ''' Initial state given to chkIpc when the form loads.
    ''' </summary>
    Public IpcSelected As Boolean
    Private _mMemLst() As Integer
    Private _mSvrTabId As Long
    Private _mIsMemLst As Boolean = False
    Private ReadOnly _addedNodes As New Dictionary(Of Integer, TreeNode)
    Private ReadOnly _nodesToExpand As New List(Of Integer)


    ''' <summary>
    ''' With this on, checking a node also checks its subtree and unchecking clears its ancestors.
    ''' An item also counts as selected when a cached ancestor is selected, and OK sends only the
    ''' topmost selected items.
    ''' </summary>
    Public Property SmartSelect() As Boolean
        Get
            Return chkSmart.Checked
        End Get
        Set(ByVal value As Boolean)
            chkSmart.Checked = value
        End Set
    End Property

    Public Event AddToSearch(ByVal ipcLst() As IPCItem, ByVal eclaChk As Boolean, ByVal cpcChk As Boolean, ByVal icoChk As Boolean, _
                            ByVal ipcChk As Boolean, ByVal smrtChk As Boolean)

    ''' <summary>
    ''' lvl is 0 when the level combo is disabled, and range is -1 for the "Show All" entry; see
    ''' cmdChange_Click.
    ''' </summary>
    Public Event IpcLvlChanged(ByVal lvl As Short, ByVal svrTabId As Long, ByVal range As Long)
    Public Event IpcLvlChangedMemLst(ByVal lvl As Short, ByVal memLst As Integer(), ByVal svrTabId As Long, ByVal range As Long)

    Private _user As VelneZa.User.Model
    Private ReadOnly _title As String
#Region "NewCodeModule"

    ''' <summary>
    ''' Supplies the list that cmdLstAddToSearch_Click searches; if it has not been called, the For
    ''' Each over Nothing there throws.
    ''' </summary>
    Public Sub SetClassList(classList As List(Of ClassEty))
        _classes = classList

    End Sub

#End Region

    Public Sub New(ByVal title As String, ByVal inUser As VelneZa.User.Model)
        MyBase.New()

        _user = inUser

        InitializeComponent()
        _title = title
        ' Translate rebuilds this same caption from the stored title.
        Me.Text = title & Space(1) & LocalisationDb.GetLng(2862)

        m_nodeCache = New SortedDictionary(Of Integer, IPCItem)
        m_selectedIpcClasses = New Dictionary(Of Integer, IPCItem)

    End Sub

    ''' <summary>
    ''' Sets the texts in the language chosen now.
    ''' </summary>
    Public Sub Translate()
        Me.Text = _title & Space(1) & LocalisationDb.GetLng(2862)
        For Each c As ILocalisable In New ILocalisable() {btnCancel, btnOk, btnClear, chkSmart, chkIpc, cmdShowInTree, cmdLstAddToSearch, lblLoading, cmdChange, chkUseLvl}
            c.LngId = c.LngId
        Next
    End Sub
    ''' <summary>
    ''' Selects which event cmdChange raises. In member-list mode svrTabId is not stored, so
    ''' _mSvrTabId keeps its previous value and that value is still passed to IpcLvlChangedMemLst;
    ''' outside member-list mode memLst is ignored.
    ''' </summary>
    Public Sub SetParams(ByVal isMemLst As Boolean, Optional ByVal svrTabId As Long = 0, Optional ByVal memLst() As Integer = Nothing)
        If isMemLst Then
            _mIsMemLst = True
            _mMemLst = memLst
        ElseIf isMemLst = False Then
            _mIsMemLst = False
            _mSvrTabId = svrTabId
        End If
    End Sub
    ''' <summary>
    ''' Order matters: the type checkboxes are set before GetCheckedTypes reads them into
    ''' m_displayedClassTypes, and the handle is created before the loader thread begins marshalling
    ''' back through ipcTree.
    ''' </summary>
    Private Sub frmSelectIPC_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Icon = Icon.FromHandle(My.Resources.diagram4.GetHicon)


        If _user IsNot Nothing Then
            ' Hiding the boxes does not uncheck them; chkIpc still takes IpcSelected below.
            If IxsaLix.LicenceInfo.IsStandard Then
                'standard user: cpc, ipc, eclaetc. invisible
                chkIpc.Visible = False
                chkIco.Visible = False
                chkEcla.Visible = False
                chkCpc.Visible = False
            End If

            If IxsaLix.LicenceInfo.IsPremium Then
                cmdChange.Visible = True
                cmbIpcLvl.Visible = True
                chkUseLvl.Visible = True
                cmbTop.Visible = True
                btnExcelExport.Visible = True
            Else
                cmdChange.Visible = False
                cmbIpcLvl.Visible = False
                chkUseLvl.Visible = False
                cmbTop.Visible = False
                btnExcelExport.Visible = False
            End If
        End If


        btnHelp.Text = "?"
        btnHelp.Font = New Font(btnHelp.Font, FontStyle.Bold)
        btnHelp.ForeColor = Color.Blue
        btnHelp.ToolTip = LocalisationDb.GetLng(2511)
        btnHelp.ButtonStyle = SipSimpleButton.SipSimpleButtonStyle.normal

        ' With the flag set, the CheckedChanged handler returns at once, so setting these boxes
        ' does not try to reshape a tree that has not been built yet.
        doNotCheck = True
        chkIpc.Checked = IpcSelected
        chkEcla.Checked = False
        chkIco.Checked = False
        chkCpc.Checked = False
        doNotCheck = False
        chkSmart.Checked = False

        cmbIpcLvl.Items.Add(LocalisationDb.GetLng(2797))    'lvl1
        cmbIpcLvl.Items.Add(LocalisationDb.GetLng(2798))    'lvl2
        cmbIpcLvl.Items.Add(LocalisationDb.GetLng(2799))    'lvl3
        cmbIpcLvl.Items.Add(LocalisationDb.GetLng(2800))    'lvl4
        cmbIpcLvl.Items.Add(LocalisationDb.GetLng(2801))    'lvl5
        ' Index 0 maps to level 1 in cmdChange_Click, and so on up to index 4, level 5.
        cmbIpcLvl.SelectedIndex = 0

        cmbTop.Items.Add("Show Top100")
        cmbTop.Items.Add("Show Top500")
        cmbTop.Items.Add("Show Top1000")
        cmbTop.Items.Add("Show Top5000")
        cmbTop.Items.Add("Show All")
        ' cmdChange_Click maps these indexes to a range of 100, 500, 1000, 5000, or -1 for all.
        cmbTop.SelectedIndex = 0

        ' The level combo stays disabled until chkUseLvl is checked.
        cmbIpcLvl.Enabled = False
        cmdChange.Enabled = True

        m_displayedClassTypes = GetCheckedTypes()
        DoCreateHandle()
        StartInitTree()
    End Sub

    Dim m_initTreeThread As System.Threading.Thread
    ''' <summary>
    ''' IPCList fetches run on this thread so the form stays responsive; only the last thread
    ''' started is kept in m_initTreeThread.
    ''' </summary>
    Private Sub StartInitTree()
        m_initTreeThread = New System.Threading.Thread(AddressOf InitTree)
        m_initTreeThread.Name = "FormSelectIPC_LoadTree"
        m_initTreeThread.Start()
    End Sub
    Private Sub InitTree()
        Try

            'load root node with level 1 to cache
            LoadNodeToCache(100000, 1)
            'Load selected nodes to cache (lvl 1 & selected nodes with 1 level below)
            Dim expandedIDs As List(Of Integer) = LoadNodesToCache(m_selectedIpcClasses)
            For Each id In expandedIDs
                LoadNodeToCache(id, 1)
            Next
            'add nodes to treeview
            If ipcTree.InvokeRequired Then
                ipcTree.Invoke(New MethodInvoker(Sub() EndInitTree(expandedIDs)))
            Else
                EndInitTree(expandedIDs)
            End If

        Catch ex As Exception
            ' On failure the tree keeps whatever nodes it had before.
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds the root id to the caller's list, so the root is always built and expanded. At level 1
    ''' its children are built at level 0, and those with matching child types get a placeholder.
    ''' AddIPCNode throws if the root is not cached.
    ''' </summary>
    Private Sub EndInitTree(ByVal expandedIds As List(Of Integer))
        ipcTree.Nodes.Clear()
        expandedIds.Add(100000)
        ipcTree.BeginUpdate()
        AddIPCNode(100000, ipcTree.Nodes, 1, m_displayedClassTypes, expandedIds)
        ipcTree.EndUpdate()
    End Sub

    Private Sub LoadNodeToCache(ByVal id As Integer, ByVal level As Integer)
        ' level is the number of levels below id that IPCList.GetTree returns; the calls in this
        ' form pass 0, 1 or 2.
        Dim tree As Dictionary(Of Integer, IPCItem) = IPCList.GetTree(id, level)
        ' The cache is written on the UI thread; a loader thread hands the fetched items over.
        Dim addToCache As MethodInvoker = Sub()
            For Each it As KeyValuePair(Of Integer, IPCItem) In tree
                If Not m_nodeCache.ContainsKey(it.Key) Then
                    m_nodeCache.Add(it.Key, it.Value)
                End If
            Next
        End Sub
        ' Called from the UI thread, for example by cmdLstAddToSearch_Click, the items are added
        ' synchronously before returning.
        If ipcTree.InvokeRequired Then
            ipcTree.Invoke(addToCache)
        Else
            addToCache()
        End If
    End Sub
    ''' <summary>
    ''' Fetches the selected items together with what IPCList.GetItemsTree returns for them, and
    ''' caches them directly on the calling thread. It then collects cached ancestors for each
    ''' selected id; an empty selection yields an empty list.
    ''' </summary>
    Private Function LoadNodesToCache(ByVal ipcClasses As Dictionary(Of Integer, IPCItem)) As List(Of Integer)
        Dim load As New List(Of Integer)
        Dim ids As New List(Of Integer)
        For Each it As KeyValuePair(Of Integer, IPCItem) In ipcClasses
            Dim item As IPCItem = it.Value
            load.Add(item.Id)
            ids.Add(item.Id)
        Next
        Dim tree As Dictionary(Of Integer, IPCItem) = IPCList.GetItemsTree(load)
        For Each it As KeyValuePair(Of Integer, IPCItem) In tree
            If Not m_nodeCache.ContainsKey(it.Key) Then
                m_nodeCache.Add(it.Key, it.Value)
            End If
        Next

        Dim parentIDsToExpand As New List(Of Integer)
        For Each i As Integer In ids
            AddParentNodesToList(i, parentIDsToExpand)
        Next
        Return parentIDsToExpand
    End Function
    ''' <summary>
    ''' Walks ParId links through the cache and adds each ancestor below the root, but not the item
    ''' itself. Example: item 7 with parent 5, whose parent is 3, whose parent is 100000, adds 5 and
    ''' then 3. The walk also stops at the first ancestor that is not cached, and ancestors shared
    ''' by several items are added once per item.
    ''' </summary>
    Private Sub AddParentNodesToList(ByVal id As Integer, ByVal list As List(Of Integer))
        Dim nde As IPCItem = Nothing
        If m_nodeCache.TryGetValue(id, nde) Then
            Dim parentId As Integer = nde.ParId
            If parentId = 100000 Then Return
            list.Add(nde.ParId)
            While m_nodeCache.TryGetValue(parentId, nde)
                parentId = nde.ParId
                If parentId = 100000 Then Return
                list.Add(nde.ParId)
            End While
        End If
    End Sub
    Private Function GetCheckedTypes() As IPCItemType
        ' Adding each checked box's flag equals combining the flags with Or, as long as the flags
        ' share no bits.
        Dim r As IPCItemType = IPCItemType.NONE
        If chkIpc.Checked Then r += IPCItemType.IPC
        If chkEcla.Checked Then r += IPCItemType.Eclaetc
        If chkIco.Checked Then r += IPCItemType.Ico
        If chkCpc.Checked Then r += IPCItemType.Cpc
        Return r
    End Function
    ''' <summary>
    ''' Callers must cache id first; an uncached id raises "node not cached".
    ''' </summary>
    Private Sub AddIPCNode(ByVal id As Integer, ByVal nodeList As TreeNodeCollection,
                                         ByVal level As Integer, ByVal ipcTypes As IPCItemType, Optional ByVal expandedIds As List(Of Integer) = Nothing)
        Dim ipcItem As IPCItem = Nothing
        If m_nodeCache.TryGetValue(id, ipcItem) Then
            AddNodeToList(ipcItem, nodeList, level, ipcTypes, expandedIds)
        Else
            Throw New Exception("node not cached")
        End If
    End Sub
    ''' <summary>
    ''' level is how many more levels to build below this node: at 0 the node is built alone, and
    ''' above 0 its children are built with level-1. An id in expandedIds is built with its children
    ''' and expanded whatever the level. The root passes the type filter regardless of the mask.
    ''' Node keys are id strings, which SelectIpcId relies on to walk down the tree.
    ''' </summary>
    Public Sub AddNodeToList(ByVal ipcItem As IPCItem, ByVal nodeList As TreeNodeCollection,
                                         ByVal level As Integer, ByVal ipcTypes As IPCItemType, Optional ByVal expandedIds As List(Of Integer) = Nothing)
        If (ipcItem.Type And ipcTypes) > 0 Or ipcItem.Id = 100000 Then
            Dim childNode As TreeNode = nodeList.Add(ipcItem.Id.ToString, ipcItem.Text)
            childNode.Tag = ipcItem

            Dim expandThis As Boolean = False
            If expandedIds IsNot Nothing Then
                expandThis = expandedIds.Contains(ipcItem.Id)
            End If

            ' A placeholder is added only at level exactly 0 when the children are not built now
            ' and ChildTypes shares a bit with the mask, so an expand arrow appears only where a
            ' visible child can exist.
            If Not expandThis AndAlso level = 0 AndAlso ContainsValidChild(ipcItem, ipcTypes) Then
                'create temporary node holong childs. See ipcTree_BeforeExpand for creating childnodes
                childNode.Nodes.Add("-99", LocalisationDb.GetLng(2310)) 'temporary node
            End If
            'check node "checked" state
            If IpcIsSelected(ipcItem) Then
                doNotCheck = True
                childNode.Checked = True
                doNotCheck = False
            End If


            ' An item typed Cpc combined with Ico is coloured as Cpc; any type not matched here is
            ' black.
            If ipcItem.Type = IPCItemType.Cpc Or ipcItem.Type = (IPCItemType.Cpc Or IPCItemType.Ico) Then
                childNode.ForeColor = Color.Blue
            ElseIf ipcItem.Type = IPCItemType.Eclaetc Then
                childNode.ForeColor = Color.DarkViolet
            ElseIf ipcItem.Type = IPCItemType.Ico Then
                childNode.ForeColor = Color.Green
            Else
                childNode.ForeColor = Color.Black
            End If

            ' Every child id must already be cached, or AddIPCNode throws.
            If expandThis Or level > 0 Then
                For Each i As Integer In ipcItem.ChildList
                    AddIPCNode(i, childNode.Nodes, level - 1, ipcTypes, expandedIds)
                Next
                If expandThis Then
                    childNode.Expand()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' True when the item's ChildTypes mask shares any bit with t.
    ''' </summary>
    Private Function ContainsValidChild(ByVal ipc As IPCItem, ByVal t As IPCItemType) As Boolean
        If (ipc.ChildTypes And t) > 0 Then Return True
        Return False
    End Function
    Private Sub ipcTree_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles ipcTree.BeforeExpand
        'if child is not loaded remove "-99" node and populate childnodes
        ExpandNode(e.Node)
    End Sub

    ''' <summary>
    ''' Starts a loader only while the placeholder is a direct child. Expansion goes ahead at once
    ''' showing the placeholder until EndExpand replaces it. A new thread is started on every such
    ''' expand, and only the latest thread is kept.
    ''' </summary>
    Private Sub ExpandNode(ByVal nde As TreeNode)
        If nde.Nodes.ContainsKey("-99") Then
            Dim tempNde As TreeNode = nde.Nodes("-99")
            If nde.Level + 1 = tempNde.Level Then
                'remove tempnode from node must be done on main thread
                m_expandThread = New System.Threading.Thread(AddressOf BeginExpand)
                m_expandThread.Name = "FormTopIPC::BeginExpand"
                m_expandThread.Start(nde)
            End If
        End If
    End Sub
    Private m_expandThread As System.Threading.Thread
    ''' <summary>
    ''' Fetches two levels below the node, so the children EndExpand builds and the level below them
    ''' are cached before the UI thread rebuilds the node.
    ''' </summary>
    Private Sub BeginExpand(ByVal nde As TreeNode)
        Try
            Dim it As IPCItem = TryCast(nde.Tag, IPCItem)
            LoadNodeToCache(it.Id, 2)
            If ipcTree.InvokeRequired Then
                ipcTree.Invoke(New MethodInvoker(Sub() EndExpand(nde)))
            Else
                EndExpand(nde)
            End If
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Clearing removes the placeholder; the children are rebuilt at level 0 with the current mask.
    ''' SelectIpcId also calls this synchronously, so the children must already be cached.
    ''' </summary>
    Private Sub EndExpand(ByVal nde As TreeNode)
        nde.Nodes.Clear()
        Dim it As IPCItem = TryCast(nde.Tag, IPCItem)
        For Each i As Integer In it.ChildList
            AddIPCNode(i, nde.Nodes, 0, m_displayedClassTypes)
        Next
    End Sub
    ''' <summary>
    ''' The drag payload is a one-element IPCItem array stored under the "ipclist" format, which a
    ''' drop target must ask for by that name.
    ''' </summary>
    Private Sub ipcTree_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles ipcTree.ItemDrag
        Try
            Dim objDrag As New DataObject
            Dim tNode As TreeNode = e.Item
            Dim data As IPCItem() = {tNode.Tag}
            objDrag.SetData("ipclist", data)

            DoDragDrop(objDrag, DragDropEffects.All)
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Re-entrancy guard shared by AfterCheck and the type checkbox handler; it is set around each
    ''' programmatic change of a Checked state.
    ''' </summary>
    Dim doNotCheck As Boolean
    ''' <summary>
    ''' Only the node the user clicked is written to the selection. Cascaded checks fire AfterCheck
    ''' while doNotCheck is set and return early, so checked children stay out of the dictionary and
    ''' are treated as selected by IpcIsSelected instead. Unchecking removes the node and every
    ''' ancestor.
    ''' </summary>
    Private Sub ipcTree_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles ipcTree.AfterCheck
        If doNotCheck Then Return
        UpdateNodeChecked(e.Node, e.Node.Checked)
        doNotCheck = True
        If SmartSelect Then
            CheckChildNodes(e.Node, e.Node.Checked)
            If e.Node.Checked = False Then
                UncheckParent(e.Node)
            End If
        End If
        doNotCheck = False
    End Sub
    ''' <summary>
    ''' Add and remove are both idempotent; a node without an IPCItem tag, such as the placeholder,
    ''' is ignored.
    ''' </summary>
    Private Sub UpdateNodeChecked(ByVal node As TreeNode, ByVal isChecked As Boolean)
        Dim it As IPCItem = TryCast(node.Tag, IPCItem)
        If it IsNot Nothing Then
            If isChecked Then
                If Not m_selectedIpcClasses.ContainsKey(it.Id) Then
                    m_selectedIpcClasses.Add(it.Id, it)
                End If
            Else
                If m_selectedIpcClasses.ContainsKey(it.Id) Then
                    m_selectedIpcClasses.Remove(it.Id)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Starts with the node itself, then clears the check mark and the selection entry of each
    ''' ancestor up to the top node.
    ''' </summary>
    Private Sub UncheckParent(ByVal inNode As TreeNode)
        Dim nde As TreeNode = inNode
        While nde IsNot Nothing
            nde.Checked = False
            UpdateNodeChecked(nde, False)
            nde = nde.Parent
        End While
    End Sub
    ''' <summary>
    ''' Recurses through every built descendant, placeholders included; only visual states change
    ''' here.
    ''' </summary>
    Private Sub CheckChildNodes(ByVal nde As TreeNode, ByVal checked As Boolean)
        nde.Checked = checked
        Dim cNde As TreeNode
        For Each cNde In nde.Nodes
            If cNde IsNot Nothing Then
                CheckChildNodes(cNde, checked)
            End If
        Next
    End Sub
    ''' <summary>
    ''' True when any direct child is the "-99" placeholder, meaning the children have not been
    ''' fetched yet.
    ''' </summary>
    Private Function MustLoadChildNodes(ByRef nde As TreeNode) As Boolean
        Dim result As Boolean = False
        For Each n As TreeNode In nde.Nodes
            If n.Name = "-99" Then
                result = True
                Exit For
            End If
        Next
        Return result
    End Function
    ''' <summary>
    ''' A failure to create the handle is reported and loading continues.
    ''' </summary>
    Private Sub DoCreateHandle()
        Try

            Me.CreateHandle()

        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Fetches the path to id with IPCList.GetItemsTree. For every item on it other than id, the
    ''' uncached children are fetched too, so siblings along the path can be built. It then turns on
    ''' the checkboxes for id's types, opens each level from the root down, and marks the node.
    ''' </summary>
    Private Sub SelectIpcId(ByVal id As Integer)
        Dim load As New List(Of Integer)
        load.Add(id)

        'load all parents of id
        Dim tree As Dictionary(Of Integer, IPCItem) = IPCList.GetItemsTree(load)
        Dim moreLst As New List(Of Integer)
        For Each it As KeyValuePair(Of Integer, IPCItem) In tree
            Dim item As IPCItem = it.Value
            If Not m_nodeCache.ContainsKey(item.Id) Then
                m_nodeCache.Add(item.Id, item)
            End If
            'load Childs of parent
            If item.Id <> id Then
                For Each c As Integer In item.ChildList
                    If Not m_nodeCache.ContainsKey(c) Then
                        moreLst.Add(c)
                    End If
                Next
            End If
        Next

        If moreLst.Count > 0 Then
            Dim it2 As Dictionary(Of Integer, IPCItem) = IPCList.GetItemsById(moreLst.ToArray)
            For Each ip As KeyValuePair(Of Integer, IPCItem) In it2
                Dim item As IPCItem = ip.Value
                If Not m_nodeCache.ContainsKey(item.Id) Then
                    m_nodeCache.Add(item.Id, item)
                End If
            Next
        End If

        ' Throws KeyNotFoundException if id came back in neither fetch; both callers catch it and
        ' show the message.
        Dim nodeItem As IPCItem = m_nodeCache(id)
        ' Turning a box on here fires chkCPC_CheckedChanged, which adds the newly allowed nodes
        ' and updates m_displayedClassTypes before the walk below. chkIpc is never switched on
        ' here.
        If (nodeItem.Type And IPCItemType.Eclaetc) = IPCItemType.Eclaetc And (chkEcla.Checked = False) Then
            chkEcla.Checked = True
        End If

        If (nodeItem.Type And IPCItemType.Ico) = IPCItemType.Ico And (chkIco.Checked = False) Then
            chkIco.Checked = True
        End If
        If (nodeItem.Type And IPCItemType.Cpc) = IPCItemType.Cpc And (chkCpc.Checked = False) Then
            chkCpc.Checked = True
        End If

        ' Holds the path from id up to, but not including, the root; popping yields the root's
        ' child first.
        Dim baseNde As Stack(Of IPCItem) = New Stack(Of IPCItem)
        While nodeItem.Id <> 100000
            baseNde.Push(nodeItem)
            nodeItem = m_nodeCache(nodeItem.ParId)
        End While


        ' At each level the placeholder is replaced synchronously, so the Expand that follows
        ' finds no placeholder and BeforeExpand starts no loader thread.
        ipcTree.BeginUpdate()
        Dim tNde As TreeNode = ipcTree.Nodes(0)
        While baseNde.Count > 0
            If tNde.Nodes.ContainsKey("-99") Then
                'remove temp node and expand parent
                EndExpand(tNde)
            End If
            tNde.Expand()
            nodeItem = baseNde.Pop
            ' Lookup by the id key returns Nothing when the child was not built, for example
            ' because the type filter excluded it, and the walk ends there.
            tNde = tNde.Nodes(nodeItem.Id.ToString)
            If tNde Is Nothing Then
                Exit While
            End If
        End While

        ipcTree.EndUpdate()
        If tNde Is Nothing Then Return
        doNotCheck = True
        ' AfterCheck is suppressed, so the id is written to the selection directly.
        tNde.BackColor = Color.Yellow
        tNde.Checked = True
        If Not m_selectedIpcClasses.ContainsKey(id) Then
            m_selectedIpcClasses.Add(id, m_nodeCache(id))
        End If
        ipcTree.SelectedNode = tNde
        doNotCheck = False
    End Sub
    Private Sub ExpandAllParents(ByVal inNode As TreeNode)
        Dim node As TreeNode = inNode.Parent
        While node IsNot Nothing
            node.Expand()
            node = node.Parent
        End While
    End Sub
    ''' <summary>
    ''' Rebuilds from the cache without fetching; with an empty list only the root is expanded.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        m_selectedIpcClasses.Clear()
        EndInitTree(New List(Of Integer))
    End Sub
    ''' <summary>
    ''' With SmartSelect on, the selection is reduced to its topmost items. Example: with A and its
    ''' child B selected, if A comes first, B is skipped because ParentInList finds A. If B comes
    ''' first, A later removes B through RemoveChildsFromList. Either way only A is sent.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If m_selectedIpcClasses.Count < 1 Then
            Dim dlg As New Common.Forms.DialogBox
            dlg.ShowError(LocalisationDb.GetLng(1065))
            Return
        End If

        If SmartSelect Then
            Dim list As New Dictionary(Of Integer, IPCItem)
            For Each it As KeyValuePair(Of Integer, IPCItem) In m_selectedIpcClasses
                If Not ParentInList(it.Value, list) Then
                    RemoveChildsFromList(it.Value, list)
                    list.Add(it.Value.Id, it.Value)
                End If
            Next
            RaiseEvent AddToSearch(list.Values.ToArray, chkEcla.Checked, chkCpc.Checked, chkIco.Checked, chkIpc.Checked, True)
        Else
            RaiseEvent AddToSearch(m_selectedIpcClasses.Values.ToArray, chkEcla.Checked, chkCpc.Checked, chkIco.Checked, chkIpc.Checked, False)
        End If
    End Sub
    ''' <summary>
    ''' Closing only hides the form, so the cache, the selection and the tree survive for the next
    ''' time it is shown.
    ''' </summary>
    Private Sub FormSelectIPC_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        e.Cancel = True
        Visible = False
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.Visible = False

    End Sub

    ''' <summary>
    ''' Reshapes the existing tree in place instead of rebuilding it, then remembers the new mask
    ''' for later comparisons.
    ''' </summary>
    Private Sub chkCPC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCpc.CheckedChanged, chkEcla.CheckedChanged, chkIpc.CheckedChanged, chkIco.CheckedChanged
        If doNotCheck Then Return
        If ipcTree Is Nothing Then Return

        Dim t As IPCItemType = GetCheckedTypes()
        If ipcTree.Nodes.Count >= 1 Then
            ShowMissingNodes(ipcTree.Nodes(0), m_displayedClassTypes, t)
        End If
        m_displayedClassTypes = t

    End Sub
    ''' <summary>
    ''' Iterates backwards because nodes are removed during the loop. Children that fail the new
    ''' mask are dropped with their subtrees, and the rest are recursed into. Cached children that
    ''' failed the old mask but pass the new one are then appended at level 0. Example: going from
    ''' IPC to IPC plus Cpc adds cached Cpc children and removes nothing.
    ''' </summary>
    Private Sub ShowMissingNodes(ByVal nde As TreeNode, ByVal ipcTypeOld As IPCItemType, ByVal ipcType As IPCItemType)
        Dim it As IPCItem = TryCast(nde.Tag, IPCItem)
        For i As Integer = nde.Nodes.Count - 1 To 0 Step -1
            Dim cNde As TreeNode = nde.Nodes(i)
            Dim cIt As IPCItem = TryCast(cNde.Tag, IPCItem)
            If cIt IsNot Nothing Then
                If (cIt.Type And ipcType) = 0 Then
                    cNde.Remove()   'reomove the node
                Else
                    ShowMissingNodes(cNde, ipcTypeOld, ipcType)
                End If
            End If
        Next
        For Each i As Integer In it.ChildList
            Dim c As IPCItem = Nothing
            If m_nodeCache.TryGetValue(i, c) Then
                If ((c.Type And ipcTypeOld) = 0) AndAlso (c.Type And ipcType) > 0 Then
                    AddIPCNode(i, nde.Nodes, 0, ipcType)
                End If
            End If
        Next
    End Sub
    Private Sub lstTopIpc_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles lstTopIpc.CellDoubleClick
        Try
            ' Row index -1 is the header; rows whose second cell is "0" are also ignored.
            If e.RowIndex = -1 Then Return
            If lstTopIpc.RowsOrg(e.RowIndex).Cells(1).Value = "0" Then Return
            SelectIpcId(CInt(lstTopIpc.Rows.ItemByIndex(e.RowIndex).Key))
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' While the columns are narrower than the form minus 20 pixels, the third column fills the
    ''' remaining width.
    ''' </summary>
    Private Sub FormTopIPC_ResizeBegin(sender As Object, e As EventArgs) Handles Me.ResizeBegin
        Dim tWidth As Integer = 0

        For Each cc As DataGridViewColumn In lstTopIpc.Columns
            tWidth += cc.Width
        Next
        If (tWidth < Me.Width - 20) And lstTopIpc.ColumnCount > 1 Then
            lstTopIpc.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End If
    End Sub
    ''' <summary>
    ''' Switching back to None when resizing ends keeps the widths that Fill produced.
    ''' </summary>
    Private Sub FormTopIPC_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        If lstTopIpc.ColumnCount > 1 Then
            lstTopIpc.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        End If
    End Sub

    Private Sub FormTopIPC_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Dim width As Integer = 0

        If lstTopIpc.Columns.Count > 0 Then
            For Each cc As DataGridViewColumn In lstTopIpc.Columns
                width += cc.Width
            Next
        Else
            Return
        End If
        If width < Me.Width - 20 And lstTopIpc.ColumnCount > 1 Then
            lstTopIpc.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End If

    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click, MyBase.HelpRequested
        Try
            HelpLink.OpenHelp("G_Lnk_Help_TopIpcCpc_")
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub chkUseLvl_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseLvl.CheckedChanged
        If chkUseLvl.Checked Then
            cmbIpcLvl.Enabled = True
        ElseIf Not chkUseLvl.Checked Then
            cmbIpcLvl.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Example: "Show Top500" with the level combo disabled raises lvl 0 and range 500, and "Show
    ''' All" sends range -1.
    ''' </summary>
    Private Sub cmdChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChange.Click
        Dim lvl As Short
        Dim range As Long = 0L

        If cmbTop.SelectedIndex = 0 Then
            range = 100L
        ElseIf cmbTop.SelectedIndex = 1 Then
            range = 500L
        ElseIf cmbTop.SelectedIndex = 2 Then
            range = 1000L
        ElseIf cmbTop.SelectedIndex = 3 Then
            range = 5000L
        ElseIf cmbTop.SelectedIndex = 4 Then
            range = -1L
        End If

        If cmbIpcLvl.Enabled = True Then
            If cmbIpcLvl.SelectedIndex = 0 Then
                lvl = 1
            ElseIf cmbIpcLvl.SelectedIndex = 1 Then
                lvl = 2
            ElseIf cmbIpcLvl.SelectedIndex = 2 Then
                lvl = 3
            ElseIf cmbIpcLvl.SelectedIndex = 3 Then
                lvl = 4
            ElseIf cmbIpcLvl.SelectedIndex = 4 Then
                lvl = 5
            ElseIf cmbIpcLvl.SelectedIndex = 5 Then
                lvl = 6
            End If
        Else
            lvl = 0
        End If
        ' The mode chosen by SetParams decides which event carries the request.
        If Not _mIsMemLst Then
            RaiseEvent IpcLvlChanged(lvl, _mSvrTabId, range)
        Else
            RaiseEvent IpcLvlChangedMemLst(lvl, _mMemLst, _mSvrTabId, range)
        End If
    End Sub

    Private Sub btnExcelExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExcelExport.Click
        Dim classList As New List(Of IxsaLix.Types.Analyse.ClassificationExport)
        Dim clExportStarter As New InExport.Analyse.ClassificationExport
        Dim tstr As String = ""

        ' Grid columns 1 to 3 give class, description and count; the total count is read from the
        ' tooltip of column 4, not from its value.
        For Each lstViewRow As Common.Controls.SipViewRow In lstTopIpc.Rows
            Dim clExport As New IxsaLix.Types.Analyse.ClassificationExport()
            'Set Values
            clExport.Cls = lstViewRow.Cells(1).Value
            clExport.Dsc = lstViewRow.Cells(2).Value
            clExport.Cnt = lstViewRow.Cells(3).Value
            clExport.TotalCnt = lstViewRow.Cells(4).ToolTipText

            classList.Add(clExport)
        Next

        clExportStarter.Start(classList, tstr)
    End Sub
    Private _classes As List(Of ClassEty)
    ''' <summary>
    ''' Rows not yet cached are fetched synchronously on the UI thread. The cached item is used only
    ''' to filter ids; the item sent is the one from _classes. Sorting by id and then reversing
    ''' sends the items in descending id order. An id listed twice in _classes makes
    ''' SortedDictionary.Add throw.
    ''' </summary>
    Private Sub cmdLstAddToSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLstAddToSearch.Click

        If lstTopIpc.SelectedRows.Count > 0 Then
            Dim selectedIpcClasses As New Dictionary(Of Integer, IPCItem)
            For Each it In lstTopIpc.SelectedRows
                Dim id As Integer = it.key
                If Not m_nodeCache.ContainsKey(id) Then
                    LoadNodeToCache(id, 0)
                End If
                If m_nodeCache.ContainsKey(id) Then
                    selectedIpcClasses.Add(id, m_nodeCache(id))
                End If
            Next
            Dim toConvert As New SortedDictionary(Of Long, IPCItem)
            For Each it As KeyValuePair(Of Integer, IPCItem) In selectedIpcClasses
                For Each x As ClassEty In _classes
                    If x.IpcId = it.Key Then
                        toConvert.Add(x.IpcId, x.ipc)
                    End If
                Next
            Next

            RaiseEvent AddToSearch(toConvert.Values.Reverse.ToArray, chkEcla.Checked, chkCpc.Checked, chkIco.Checked, chkIpc.Checked, chkSmart.Checked)
        End If
    End Sub

    ''' <summary>
    ''' Depth-first removal of all cached descendants; the walk does not go below a child that is
    ''' not cached.
    ''' </summary>
    Private Sub RemoveChildsFromList(ByVal x As IPCItem, ByVal list As Dictionary(Of Integer, IPCItem))
        For Each i As Integer In x.ChildList
            Dim it As IPCItem = Nothing
            If m_nodeCache.TryGetValue(i, it) Then
                RemoveChildsFromList(it, list)
                list.Remove(i)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns True when any cached ancestor of x is already in the list; x itself is not tested.
    ''' </summary>
    Private Function ParentInList(ByVal x As IPCItem, ByVal list As Dictionary(Of Integer, IPCItem))
        ' The walk returns False once the parent of x or an ancestor is missing from the cache.
        Dim it As IPCItem = Nothing
        m_nodeCache.TryGetValue(x.ParId, it)
        While it IsNot Nothing
            If list.ContainsKey(it.Id) Then
                Return True
            Else
                If Not m_nodeCache.TryGetValue(it.ParId, it) Then
                    it = Nothing
                    Return False
                End If
            End If
        End While
        Return False
    End Function

    Private Sub cmdShowInTree_Click(sender As Object, e As EventArgs) Handles cmdShowInTree.Click
        Try
            ' Exactly one row must be selected, and rows whose second cell is "0" are ignored.
            If lstTopIpc.SelectedRows.Count <> 1 Then Return
            If lstTopIpc.SelectedRows(0).Cells(1).Value = "0" Then Return
            SelectIpcId(lstTopIpc.SelectedKeys.Item(0))
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Example: with A selected and SmartSelect on, A's child C counts as selected through the
    ''' recursion to A. When no selected ancestor is found, or an ancestor is not cached, the
    ''' function ends without a Return and yields False.
    ''' </summary>
    Private Function IpcIsSelected(ByVal ipcItem As IPCItem) As Boolean
        If m_selectedIpcClasses.ContainsKey(ipcItem.Id) Then
            Return True
        ElseIf SmartSelect Then
            Dim parent As IPCItem = Nothing
            If m_nodeCache.TryGetValue(ipcItem.ParId, parent) Then
                Return IpcIsSelected(parent)
            End If
        Else
            Return False
        End If
    End Function

End Class
