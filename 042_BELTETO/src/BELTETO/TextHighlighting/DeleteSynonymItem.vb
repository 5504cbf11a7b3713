' On click, takes the synonym out of its group by clearing Group. If that leaves the group empty,
' a Yes/No box names the group, and Yes also clears the group's Schema.
Imports LngSelect
Imports System.Windows.Forms

Namespace BELTETO.TextHighlighting
Public Class DeleteSynonymItem
    Inherits LocalisedControls.ToolStripMenuItem

    Public Sub New(ByVal syn As Synonym)
        m_synonym = syn
        Me.Text = GetLng(2461)
    End Sub

    Protected m_synonym As Synonym

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        Dim gr As SynonymGroup = m_synonym.Group
        m_synonym.Group = Nothing
        If gr.Count = 0 Then
            Dim res As MsgBoxResult
            ' %NAME% in the localised text is replaced by the group name, which also serves as the
            ' box title.
            Dim txt As String = GetLng(2532)
            txt = txt.Replace("%NAME%", gr.Name)
            res = MsgBox(txt, MsgBoxStyle.YesNo, gr.Name)
            If res = MsgBoxResult.Yes Then
                gr.Schema = Nothing
            End If
        End If
    End Sub

End Class
End Namespace
