' Adds an expression as a synonym, either to an existing synonym group or to a group that is
' created when the entry is used. The group constructor labels and colours the entry like that
' group, while the schema constructor leaves the group empty until a mouse-up creates one in the
' schema, named after the expression. On a right-button release the synonym dialog is shown, and
' cancelling clears the synonym's Group and, for a group created here, its Schema. A newly created
' group then gets its own dialog, and cancelling that also clears its Schema.
Imports LngSelect
Imports System.Windows.Forms

Namespace BELTETO.TextHighlighting
Public Class AddSynonymMenuItem
    Inherits LocalisedControls.ToolStripMenuItem

    Public Sub New(ByVal schema As Schema, ByVal expression As String)
        m_schema = schema
        m_expression = expression
        Me.Text = GetLng(2459)
    End Sub

    Public Sub New(ByVal synGrp As SynonymGroup, ByVal expression As String)
        m_group = synGrp
        m_expression = expression
        Me.Text = m_group.Name
        Me.BackColor = m_group.Style.BackColor.WindowsColor
        Me.ForeColor = m_group.Style.ForeColor.WindowsColor
    End Sub

    Protected m_schema As Schema
    Protected m_group As SynonymGroup
    Protected m_expression As String

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim added As Boolean = False
        ' A Nothing group means the schema constructor was used, so the group is made here and
        ' added is remembered for the cancel paths below.
        If m_group Is Nothing Then
            m_group = m_schema.CreateNewItem
            m_group.Name = m_expression
            added = True
        End If
        Dim synonym As New Synonym(m_group, m_expression, False)

        ' Only the right button opens the synonym dialog; a left-button release keeps the synonym
        ' with the values given to its constructor.
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            If synonym.ShowDialog(True) = DialogResult.Cancel Then
                synonym.Group = Nothing
                MyBase.OnMouseUp(e)
                If added Then
                    m_group.Schema = Nothing
                End If

                Exit Sub
            End If
        End If
        If added Then
            If m_group.ShowDialog(True) = DialogResult.Cancel Then
                m_group.Schema = Nothing
            End If
        End If

        MyBase.OnMouseUp(e)
    End Sub

End Class
End Namespace
