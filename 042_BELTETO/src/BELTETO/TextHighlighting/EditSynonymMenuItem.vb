' Opens the dialog of the synonym given at construction when clicked, then lets the base class run
' its normal click handling.
Imports LngSelect
Imports System.Windows.Forms

Namespace BELTETO.TextHighlighting
Public Class EditSynonymMenuItem
    Inherits LocalisedControls.ToolStripMenuItem

    Public Sub New(ByVal syn As Synonym)
        m_synonym = syn
        Me.Text = GetLng(2433)
    End Sub

    Protected m_synonym As Synonym

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        m_synonym.ShowDialog(False)
        MyBase.OnClick(e)
    End Sub

End Class
End Namespace
