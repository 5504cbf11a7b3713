' Holds the node tree behind a view. Its root node has level 0 when the root is shown and -1 when
' it is hidden. Children come from the overridable GetChilds, and new nodes go under a given
' parent, which defaults to the root. AfterNodeChildsLoaded raises NodeChildsLoaded, and
' NodeSkipList handles that event by reloading the rows of that node. Here the insert and delete
' hooks do nothing, and CanInsertNodes refuses every insert.
Option Explicit On 
Option Strict On

Public Class NodeTreeView
    Protected m_rootNode As Node
    Protected m_showRoot As Boolean
    Protected m_isFiltered As Boolean

    ''' <summary>
    ''' NodeSkipList.LoadSkipList gives the root row 0 when the root is shown and -1 otherwise, so
    ''' the first child lands on row 0 either way.
    ''' </summary>
    Public Sub New(Optional ByVal showRootNode As Boolean = False)
        Dim root As New RootNode
        m_showRoot = showRootNode
        If m_showRoot Then
            root.SetLevel(0)
        Else
            root.SetLevel(-1)
        End If
        m_rootNode = root
    End Sub

    Public ReadOnly Property Root() As Node
        Get
            Return m_rootNode
        End Get
    End Property
    ''' <summary>
    ''' Returns the root when it is shown, otherwise the first child. Returns Nothing when the root
    ''' is hidden and has no children.
    ''' </summary>
    Public ReadOnly Property First() As Node
        Get
            If m_showRoot Then
                Return m_rootNode
            Else
                If m_rootNode.ChildCount > 0 Then
                    Return (m_rootNode.GetChilds().First)
                End If
            End If
            Return Nothing
        End Get
    End Property

    Public Property ShowRoot() As Boolean
        Get
            Return m_showRoot
        End Get
        Set(ByVal value As Boolean)
            ' The root's level follows the flag, as in the constructor.
            m_showRoot = value
            If m_showRoot Then
                m_rootNode.SetLevel(0)
            Else
                m_rootNode.SetLevel(-1)
            End If
        End Set

    End Property

    ''' <summary>
    ''' return all childs of node
    ''' </summary>
    ''' <param name="nde"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetChilds(ByVal nde As Node) As Node()
        Return nde.GetChilds()
    End Function

    ''' <summary>
    ''' Adds Nodes to the model
    ''' </summary>
    ''' <param name="nodes"></param>
    ''' <param name="parent">Parent Node</param>
    ''' <remarks></remarks>
    Public Sub AddNodes(ByVal nodes() As Node, Optional ByVal parent As Node = Nothing)
        For Each nde As Node In nodes
            AddNode(nde, parent)
        Next
    End Sub

    ''' <summary>
    ''' Unlike AddNodes, this clears the parent's existing children before adding.
    ''' </summary>
    Public Sub SetNodes(nodes() As Node, Optional parent As Node = Nothing)
        If parent Is Nothing Then
            parent = m_rootNode
        End If
        parent.ClearChilds()
        For Each nde As Node In nodes
            AddNode(nde, parent)
        Next
    End Sub
    ''' <summary>
    ''' Adds One Node to the model
    ''' </summary>
    ''' <param name="nde"></param>
    ''' <param name="parent">Parent Node</param>
    ''' <remarks></remarks>
    Public Overridable Sub AddNode(ByVal nde As Node, Optional ByVal parent As Node = Nothing)
        If parent Is Nothing Then
            parent = m_rootNode
        End If
        parent.AddChild(nde)
    End Sub

    ''' <summary>
    ''' Detaches each node by setting its Parent to Nothing.
    ''' </summary>
    Public Overridable Sub RemoveNodes(ByVal nodes() As Node)
        For Each nde As Node In nodes
            nde.Parent = Nothing
        Next
    End Sub
#Region "Event Node Loaded"
    Public Delegate Sub NodeChildsLoadedEventHandler(ByVal nde As Node)
    Public Event NodeChildsLoaded As NodeChildsLoadedEventHandler

    ''' <summary>
    ''' When NodeSkipList cannot find this node, it rebuilds before reloading the node's rows. If
    ''' the node is still missing after that, the event is ignored.
    ''' </summary>
    Public Sub AfterNodeChildsLoaded(ByVal nde As Node)
        RaiseEvent NodeChildsLoaded(nde)
    End Sub
#End Region


    Public Overridable Function CanInsertNodes(ByVal targetNode As Node, ByVal insertPos As InsertPos, ByVal nodes() As Node, ByVal sourceView As NodeTreeView) As Boolean
        Return False
    End Function
    Public Overridable Sub InsertNodesInto(ByVal targetNode As Node, ByVal insertPos As InsertPos, ByVal nodes() As Node, ByVal sourceView As NodeTreeView)
        'nop
    End Sub
    Public Overridable Sub DeleteItems(ByVal node() As Node)
        'nop
    End Sub
End Class


Public Class RootNode
    Inherits Node

    Public Overrides ReadOnly Property Level() As Integer
        Get
            Return MyBase.Level
        End Get
    End Property

    ''' <summary>
    ''' Every column gives the same text, so a sorter ranks the root as one fixed string value.
    ''' </summary>
    Public Overrides Function GetValue(colIdx As Integer) As Object
        Return "root"

    End Function
    Public Overrides Sub AddChilds(ByVal nodes As List(Of Node))
        MyBase.AddChilds(nodes)
    End Sub
End Class
