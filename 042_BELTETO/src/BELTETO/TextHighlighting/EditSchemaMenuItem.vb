' Opens the dialog of the schema given at construction when clicked, then lets the base class run
' its normal click handling.
Imports LngSelect
Imports System.Windows.Forms

Namespace BELTETO.TextHighlighting
Public Class EditSchemaMenuItem
    Inherits LocalisedControls.ToolStripMenuItem

    Public Sub New(ByVal schema As Schema)
        m_schema = schema
        Me.Text = GetLng(2431)
    End Sub

    Protected m_schema As Schema

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        m_schema.ShowDialog(False)
        MyBase.OnClick(e)
    End Sub

End Class
End Namespace
