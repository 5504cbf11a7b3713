' Opens the dialog of the synonym group given at construction when clicked, then lets the base
' class run its normal click handling.
Imports LngSelect
Imports System.Windows.Forms

Namespace BELTETO.TextHighlighting
Public Class EditSynonymGroupMenuItem
    Inherits LocalisedControls.ToolStripMenuItem

    Public Sub New(ByVal synGrp As SynonymGroup)
        m_synonymGrp = synGrp
        Me.Text = GetLng(2432)
    End Sub

    Protected m_synonymGrp As SynonymGroup

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        m_synonymGrp.ShowDialog(False)
        MyBase.OnClick(e)
    End Sub
End Class
End Namespace
