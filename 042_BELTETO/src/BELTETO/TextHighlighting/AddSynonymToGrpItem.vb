' Builds a parent menu entry for one expression whose drop-down offers a new-group entry first,
' then one entry per group returned by the schema's GetAllItems.
Imports LngSelect
Imports System.Windows.Forms

Namespace BELTETO.TextHighlighting
Public Class AddSynonymToGrpItem
    Inherits LocalisedControls.ToolStripMenuItem

    Public Sub New(ByVal schema As Schema, ByVal m_expression As String)
        m_schema = schema
        Dim m_allSynGrps() As SynonymGroup = m_schema.GetAllItems
        DropDownItems.Add(New AddSynonymMenuItem(m_schema, m_expression))
        For Each it As SynonymGroup In m_allSynGrps
            DropDownItems.Add(New AddSynonymMenuItem(it, m_expression))
        Next
        ' The localised caption carries a %1 placeholder that is replaced by the expression.
        Me.Text = GetLng(2460).Replace("%1", m_expression)
    End Sub

    Protected m_schema As Schema
    Protected m_expression As Boolean
End Class
End Namespace
