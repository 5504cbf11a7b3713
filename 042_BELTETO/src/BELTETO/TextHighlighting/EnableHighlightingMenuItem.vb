' Switches highlighting on in the given ShRtfBox when clicked; TextContextMenuStrip adds this
' entry only while highlighting is off.
Imports LngSelect
Imports System.Windows.Forms

Namespace BELTETO.TextHighlighting
Public Class EnableHighlightingMenuItem
    Inherits LocalisedControls.ToolStripMenuItem

    Public Sub New(ByVal shrtfbox As ShRtfBox)
        m_shrtfBox = shrtfbox
        Me.Text = GetLng(2434)
    End Sub

    Protected m_shrtfBox As ShRtfBox

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        m_shrtfBox.HighlightingEnabled = True
        MyBase.OnClick(e)
    End Sub

End Class
End Namespace
