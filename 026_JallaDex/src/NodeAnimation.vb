Imports ModelInterfaces

''' <summary>
''' Animation bound to a node, positioned at the node's plus/minus box
''' </summary>
Public MustInherit Class NodeAnimation
    Inherits ColumnControl.Animation

    Protected m_node As Node

    Public Sub BindToNode(ByVal nde As Node)
        m_node = nde
    End Sub

    Public Overrides Sub Update()
        ' m_container must be an HTableNode or the cast fails. The position follows the node's
        ' current row.
        SetControlPos(CType(m_container, HTableNode).GetPlusMinusRect(m_node))
    End Sub

End Class
