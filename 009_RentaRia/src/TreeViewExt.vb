' TreeNodeExt nodes carry a Long Key and a string UniqueKey. TreeViewExt adds a node only when no
' matching node exists: it matches by Key when Key is above -1, and by UniqueKey when Key is
' exactly -1. Searches can cover only one collection or the whole tree depth-first from the root.
' Further helpers count, collect or set checked nodes.
Imports System.Windows.Forms
Public Class TreeNodeExt
    Inherits TreeNode
    ''' <summary>
    ''' A new node's Key is 0, not -1. A node must have Key set to _undefKey before it is matched by
    ''' UniqueKey.
    ''' </summary>
    Public m_Key As Long 'The database key of this node
    Public m_AdditionalInfo As New List(Of String)
#Region " Overidden Interface "
    Property Key() As Long
        Get
            Return m_Key
        End Get
        Set(ByVal Value As Long)
            m_Key = Value
        End Set
    End Property

    Public m_UniqueKey As String
    Property UniqueKey() As String
        Get
            Return m_UniqueKey
        End Get
        Set(ByVal Value As String)
            m_UniqueKey = Value
        End Set
    End Property
#End Region
End Class

Public Class TreeViewExt
    Inherits System.Windows.Forms.TreeView

#Region " Members "
    Public Const _undefKey As Integer = -1
#End Region

#Region " New TreeNode access "
    ''' <summary>
    ''' With bCheckRecursive, the duplicate check covers the whole tree from the root, not just
    ''' parentNodes. The node can therefore be refused even when it sits under another parent.
    ''' </summary>
    Public Sub AddNode(ByVal parentNodes As TreeNodeCollection, ByVal nde As TreeNodeExt, ByVal bCheckRecursive As Boolean)
        ' Check if the nde child of parentNode is already availible
        If HasNode(parentNodes, nde, bCheckRecursive) Then Exit Sub
        parentNodes.Add(nde)
    End Sub

    ''' <summary> with UniqueKey given, check for that instead for the Key. Of course this takes many longer.</summary>
    Public Function HasNode(ByVal parentNodes As TreeNodeCollection, ByRef cmpNode As TreeNodeExt, ByVal bCheckRecursive As Boolean) As Boolean
        ' The non-recursive check looks only at direct children. Here VB's = treats a Nothing
        ' UniqueKey as equal to "". Every node in the collection must be a TreeNodeExt.
        If Not bCheckRecursive Then
            For Each nde As TreeNodeExt In parentNodes
                If cmpNode.Key = _undefKey AndAlso nde.UniqueKey = cmpNode.UniqueKey Then Return True
                If cmpNode.Key > _undefKey And nde.Key = cmpNode.Key Then Return True
            Next
            Return False
        Else
            Dim fnd As TreeNodeExt = Nothing
            ' The search starts at the root Nodes, not at parentNodes, and the found node is
            ' thrown away.
            Return FindNodeByKey(Nodes, fnd, cmpNode.Key, cmpNode.UniqueKey)
        End If
    End Function

    ''' <summary>Find a node of the tree by key, False if not found</summary>
    Public Function FindNodeByKey(ByRef foundNode As TreeNodeExt, ByVal searchKey As Long) As Boolean
        Return FindNodeByKey(Nodes, foundNode, searchKey)
    End Function

    ''' <summary>recursive search for a key within the given list of nodes</summary>
    Private Function FindNodeByKey(ByVal ParentNodes As TreeNodeCollection, ByRef FoundNode As TreeNodeExt, ByRef cmpKey As Long, Optional ByRef cmpUniqueKey As String = "") As Boolean
        FoundNode = Nothing
        For Each Node As TreeNodeExt In ParentNodes
            If cmpKey = _undefKey AndAlso Not String.IsNullOrEmpty(cmpUniqueKey) AndAlso Node.UniqueKey = cmpUniqueKey Then
                FoundNode = Node
                Return True
            End If
            If cmpKey > _undefKey And Node.Key = cmpKey Then
                FoundNode = Node
                Return True
            End If
            If FindNodeByKey(Node.Nodes, FoundNode, cmpKey, cmpUniqueKey) Then Return True
        Next
        Return False
    End Function
#End Region

#Region " checked count "
    Public Function GetCheckedNodeCount() As Integer
        Dim cnt As Integer = 0
        GetCheckedNodeCount(cnt, Nodes)
        Return cnt
    End Function

    Private Sub GetCheckedNodeCount(ByRef cnt As Integer, ByVal nodesIn As TreeNodeCollection)
        For Each nde As TreeNode In nodesIn
            ' Children are counted before their parent. The order does not change the total.
            If nde.Nodes.Count > 0 Then GetCheckedNodeCount(cnt, nde.Nodes)
            If nde.Checked Then cnt += 1
        Next
    End Sub

    ''' <summary>
    ''' With bRecursive False, only top-level nodes are returned. Otherwise each checked parent
    ''' comes before its checked descendants.
    ''' </summary>
    Public Function CheckedNodes(ByVal bRecursive As Boolean) As List(Of TreeNodeExt)
        Dim retList As New List(Of TreeNodeExt)
        CheckedNodes(retList, Nodes, bRecursive)
        Return retList
    End Function

    Private Sub CheckedNodes(ByRef chkNodes As List(Of TreeNodeExt), ByVal nodesIn As TreeNodeCollection, ByVal bRecursive As Boolean)
        For Each nde As TreeNode In nodesIn
            If nde.Checked Then
                chkNodes.Add(nde)
            End If
            If bRecursive And nde.Nodes.Count > 0 Then CheckedNodes(chkNodes, nde.Nodes, bRecursive)
        Next
    End Sub

    Public Sub CheckAll(ByVal bCheck As Boolean)
        CheckAll(Nodes, bCheck)
    End Sub

    Public Sub CheckAll(ByVal nodesIn As TreeNodeCollection, ByVal bCheck As Boolean)
        For Each nde As TreeNode In nodesIn
            ' Children are set before their parent. Each assignment to Checked raises the TreeView
            ' check events for that node.
            If nde.Nodes.Count > 0 Then CheckAll(nde.Nodes, bCheck)
            nde.Checked = bCheck
        Next
    End Sub
#End Region

End Class

''' <summary>
''' Orders TreeNodeExt objects by Name, not Text, using a case-sensitive, culture-aware
''' String.Compare.
''' </summary>
Public Class TreeNodeExtSorter
    Implements IComparer


    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim nde1 As TreeNodeExt = DirectCast(x, TreeNodeExt)
        Dim nde2 As TreeNodeExt = DirectCast(y, TreeNodeExt)
        Return String.Compare(nde1.Name, nde2.Name)
    End Function

End Class
