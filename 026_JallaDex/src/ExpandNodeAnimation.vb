Imports ModelInterfaces

''' <summary>
''' Does Loading the node
''' </summary>
Public Class ExpandNodeAnimation
    Inherits NodeAnimation

    Protected m_nde As Node
    Protected m_view As NodeTreeView

    ''' <summary>
    ''' Binding the node lets Update place the animation on this node's plus/minus box.
    ''' </summary>
    Public Sub New(ByVal nde As Node, ByVal view As NodeTreeView)

        BindToNode(nde)
        m_nde = nde
        m_view = view

    End Sub

    ''' <summary>
    ''' This will be executed in a separate Thread
    ''' </summary>
    Protected Overrides Sub DoWork()
        ' IsLoaded is set before loading, so expanding again while this runs does not start a
        ' second load.
        m_nde.IsLoaded = True
        Me.m_view.SetNodes(m_nde.LoadChilds(), m_nde)
    End Sub

    ''' <summary>
    ''' Will be executed if the thread is completed
    ''' </summary>
    Protected Overrides Sub AfterWork()
        ' Lets the view react once the children are in place.
        m_view.AfterNodeChildsLoaded(m_nde)
    End Sub

End Class
