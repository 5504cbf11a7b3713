' Tree view that does its own hit testing and click handling for SipTreeNode items. Mouse down
' records the pressed node and button, and whether a plus/minus hit should expand or collapse.
' Mouse up acts only when released on the same node with the same button: it toggles the node or
' selects it, then raises its own NodeMouseClick. The selection is kept in a private field behind
' a SelectedNode property that hides the base one.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Controls
Public Class SipTreeView
    Inherits System.Windows.Forms.TreeView

    ''' <summary>
    ''' Chosen at mouse down from the node's expanded state at that moment; mouse up applies it only
    ''' if the node is still in that state.
    ''' </summary>
    Private Enum NodeAction
        None
        Expand
        Collapse
    End Enum

    'Declares the event 
    Public Event NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs)

    'Support variables needed to get expand/colapse working
    Dim meSelectedNode As SipTreeNode = Nothing
    ''' <summary>
    ''' Cleared on every press so an action left over from an earlier press is never applied.
    ''' </summary>
    Private mNodeAct As NodeAction = NodeAction.None
    Private mDownNode As SipTreeNode = Nothing
    Private mDownButton As MouseButtons = MouseButtons.None

    ''' <summary>
    ''' Only a left press on a node's plus/minus area sets an expand or collapse action; every other
    ''' press leaves the action at None.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

        'When MouseDown message to node, determine what action is intended
        'Base behaviour will be overridden for the plus/minus icon so in all cases
        'Capture the action being done (Expand, Collapse) and then set this into the 
        'OnMouseClick handler.
        Dim nde As SipTreeNode = Me.GetNodeAt(New Point(e.X, e.Y))
        mNodeAct = NodeAction.None
        If nde IsNot Nothing AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
            If nde.IsPlusMinusClick(Me.GetTreeNodeMouseClickEventArgs(nde, e)) Then
                If nde.IsExpanded Then
                    mNodeAct = NodeAction.Collapse
                Else
                    mNodeAct = NodeAction.Expand
                End If
            End If
        End If

        MyBase.OnMouseDown(e)

        'Capture information required for the MouseUp handling
        mDownNode = Me.GetNodeAt(New Point(e.X, e.Y))
        mDownButton = e.Button
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)

        Dim nde As SipTreeNode = Me.GetNodeAt(New Point(e.X, e.Y))
        ' A click counts only if press and release hit the same node with the same button;
        ' pressing on A and releasing on B does nothing.
        If nde IsNot Nothing AndAlso (nde Is mDownNode And e.Button = mDownButton) Then
            If e.Button = MouseButtons.Left Then
                If nde.IsPlusMinusClick(Me.GetTreeNodeMouseClickEventArgs(nde, e)) Then
                    ' Re-checking IsExpanded keeps a node that already changed state from being
                    ' toggled back.
                    If mNodeAct = NodeAction.Expand And Not nde.IsExpanded Then
                        nde.Expand()
                    ElseIf mNodeAct = NodeAction.Collapse And nde.IsExpanded Then
                        nde.Collapse()
                    End If
                Else
                    Call OnSelectNode(nde)
                End If
            End If
            ' Raised for any matching button, not only left, after any expand, collapse or
            ' selection.
            Call RaiseNodeMouseClick(nde, e)
        End If
    End Sub


    ''' <summary>
    ''' Overridable hook. It stores the new node and refreshes the previously selected one so that
    ''' node can redraw as unselected.
    ''' </summary>
    Protected Overridable Sub OnSelectNode(nde As SipTreeNode)
        Dim ndeSel As SipTreeNode = Me.SelectedNode

        Me.SelectedNode = nde
        If ndeSel IsNot Nothing Then
            ndeSel.Refresh()
        End If
    End Sub

    Public Property SelectedNode As SipTreeNode
        Get
            Return meSelectedNode
        End Get
        Set(ByVal value As SipTreeNode)
            meSelectedNode = value
        End Set
    End Property


    Private Sub RaiseNodeMouseClick(nde As SipTreeNode, inEventArgs As MouseEventArgs)
        RaiseEvent NodeMouseClick(Me, Me.GetTreeNodeMouseClickEventArgs(nde, inEventArgs))
    End Sub

    Private Function GetTreeNodeMouseClickEventArgs(nde As SipTreeNode, inEventArgs As System.Windows.Forms.MouseEventArgs) As System.Windows.Forms.TreeNodeMouseClickEventArgs
        Return New System.Windows.Forms.TreeNodeMouseClickEventArgs(nde, inEventArgs.Button, inEventArgs.Clicks, inEventArgs.X, inEventArgs.Y)
    End Function

    ''' <summary>
    ''' Replaces base hit testing with a recursive search that uses SipTreeNode.ContainsPoint.
    ''' </summary>
    Public Function GetNodeAt(p As Point) As SipTreeNode
        Return GetNode(Me.Nodes, p)
    End Function

    ''' <summary>
    ''' Depth-first search: each node is tested, then its children, and the first hit ends the
    ''' search. A hit on an invisible node returns Nothing only at that level, so the caller goes on
    ''' to later siblings. Every node must be a SipTreeNode, or the cast in the loop throws.
    ''' </summary>
    Private Function GetNode(ndeCol As TreeNodeCollection, p As Point) As SipTreeNode
        Dim nde As SipTreeNode = Nothing

        For Each nd As SipTreeNode In ndeCol
            If nd.ContainsPoint(p) Then
                If nd.IsVisible Then
                    nde = nd
                Else
                    Exit For
                End If
                Exit For
            End If
            nde = Me.GetNode(nd.Nodes, p)
            If nde IsNot Nothing Then
                Exit For
            End If
        Next
        Return nde
    End Function

End Class
End Namespace
