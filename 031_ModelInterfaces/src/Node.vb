Option Explicit On
Option Strict On

''' <summary>
''' A node of the tree that a NodeTreeView holds and a NodeSkipList lists as rows. A node without
''' a parent has the level given by SetLevel; every other node is one level below its parent.
''' Subclasses supply the column values and, for lazy trees, LoadChilds and ChildCount.
''' </summary>
Public MustInherit Class Node
    Implements IGetValue

    Protected m_parent As Node
    Protected m_childs As New List(Of Node)
    Protected m_level As Integer
    Protected m_isLoaded As Boolean

    Public MustOverride Function GetValue(ByVal colIdx As Integer) As Object Implements IGetValue.GetValue

    Public Overridable ReadOnly Property Level() As Integer
        Get
            If m_parent Is Nothing Then
                Return m_level
            End If
            Return m_parent.Level + 1
        End Get
    End Property

    Public Sub SetLevel(ByVal level As Integer)
        m_level = level
    End Sub

    ''' <summary>
    ''' Setting the parent moves the node from the old parent's children to the new one's;
    ''' Nothing only detaches it.
    ''' </summary>
    Public Property Parent() As Node
        Get
            Return m_parent
        End Get
        Set(ByVal value As Node)
            If m_parent IsNot Nothing Then
                m_parent.m_childs.Remove(Me)
            End If
            m_parent = value
            If value IsNot Nothing Then
                value.m_childs.Add(Me)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The number of children; a lazy node may override it to show a plus box before LoadChilds.
    ''' </summary>
    Public Overridable ReadOnly Property ChildCount() As Integer
        Get
            Return m_childs.Count
        End Get
    End Property

    Public Function GetChilds() As Node()
        Return m_childs.ToArray
    End Function

    Public Sub AddChild(ByVal nde As Node)
        nde.Parent = Me
    End Sub

    Public Overridable Sub AddChilds(ByVal nodes As List(Of Node))
        For Each nde As Node In nodes
            AddChild(nde)
        Next
    End Sub

    Public Sub ClearChilds()
        For Each nde As Node In m_childs
            nde.m_parent = Nothing
        Next
        m_childs.Clear()
    End Sub

    ''' <summary>
    ''' Set once the children were loaded through LoadChilds.
    ''' </summary>
    Public Property IsLoaded() As Boolean
        Get
            Return m_isLoaded
        End Get
        Set(ByVal value As Boolean)
            m_isLoaded = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the children to show when the node is expanded; a lazy node overrides it to fetch
    ''' them. The base returns the children it already holds.
    ''' </summary>
    Public Overridable Function LoadChilds() As Node()
        Return GetChilds()
    End Function
End Class
