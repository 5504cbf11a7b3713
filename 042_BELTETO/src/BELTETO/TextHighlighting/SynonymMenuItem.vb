' Builds a menu entry for one synonym, captioned with its expression and coloured with its style.
' Its drop-down edits the synonym, edits the group when there is one, and deletes the synonym.
Imports LngSelect
Imports System.Windows.Forms

Namespace BELTETO.TextHighlighting
Public Class SynonymMenuItem
    Inherits LocalisedControls.ToolStripMenuItem

    Public Sub New(ByVal syn As Synonym)
        m_synonym = syn
        If m_synonym IsNot Nothing Then
            If m_synonym.Group IsNot Nothing Then
                ' A synonym foo* in group Names gets the caption foo* (Names).
                Me.Text = m_synonym.Expression & " (" & m_synonym.Group.Name & ")"
            Else
                Me.Text = m_synonym.Expression
            End If
        End If
        Me.BackColor = m_synonym.Style.BackColor.WindowsColor
        Me.ForeColor = m_synonym.Style.ForeColor.WindowsColor
        DropDownItems.Add(New EditSynonymMenuItem(m_synonym))
        If m_synonym.Group IsNot Nothing Then
            DropDownItems.Add(New EditSynonymGroupMenuItem(m_synonym.Group))
        End If
        DropDownItems.Add(New DeleteSynonymItem(m_synonym))
    End Sub

    Protected m_synonym As Synonym
End Class
End Namespace
