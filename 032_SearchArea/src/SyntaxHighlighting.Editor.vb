Imports System.Text.RegularExpressions

Namespace Global.SyntaxHighlighting
    ''' <summary>
    ''' Makes the query editors of the phrase blocks (and of 005's similarity search): a ScintillaNET
    ''' box that colours the query syntax as it is typed (operators and, or, not, near, span, quoted
    ''' phrases, brackets), and a larger modal editor for long queries.
    ''' </summary>
    Public Class Editor
        Private Shared ReadOnly Syntax As New Regex("(?<op>\b(and|or|not|near\d*|span\d*)\b)|(?<quote>""[^""]*""?)|(?<brk>[()\[\]])", RegexOptions.IgnoreCase)
        Private m_colouring As Boolean

        ''' <summary>A query box filling its parent, wrapping words.</summary>
        Public Function GetNewEditor() As ScintillaNET.Scintilla
            Dim ed As New ScintillaNET.Scintilla
            ed.Dock = DockStyle.Fill
            ed.WordWrap = True
            ed.BorderStyle = BorderStyle.None
            AddHandler ed.TextChanged, AddressOf Editor_TextChanged
            Return ed
        End Function

        ''' <summary>
        ''' Opens the text in a larger editor; OK writes the edited text back, Cancel leaves it.
        ''' </summary>
        Public Sub ShowEditor(ByRef text As String)
            Using frm As New Form
                Dim ed As ScintillaNET.Scintilla = GetNewEditor()
                Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 34}
                Dim btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
                Dim btnOk As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
                pnl.Controls.Add(btnCancel)
                pnl.Controls.Add(btnOk)
                frm.Controls.Add(ed)
                frm.Controls.Add(pnl)
                frm.Text = "Query"
                frm.Size = New Size(700, 420)
                frm.StartPosition = FormStartPosition.CenterParent
                frm.AcceptButton = btnOk
                frm.CancelButton = btnCancel
                ed.Text = text
                If frm.ShowDialog() = DialogResult.OK Then text = ed.Text
            End Using
        End Sub

        Private Sub Editor_TextChanged(sender As Object, e As EventArgs)
            If m_colouring Then Return
            m_colouring = True
            Dim ed As ScintillaNET.Scintilla = DirectCast(sender, ScintillaNET.Scintilla)
            Dim selStart As Integer = ed.SelectionStart
            Dim selLength As Integer = ed.SelectionLength
            Try
                ed.SelectAll()
                ed.SelectionColor = Color.Black
                For Each m As Match In Syntax.Matches(ed.Text)
                    ed.Select(m.Index, m.Length)
                    If m.Groups("op").Success Then
                        ed.SelectionColor = Color.Blue
                    ElseIf m.Groups("quote").Success Then
                        ed.SelectionColor = Color.DarkRed
                    Else
                        ed.SelectionColor = Color.DarkGreen
                    End If
                Next
            Finally
                ed.Select(selStart, selLength)
                m_colouring = False
            End Try
        End Sub
    End Class
End Namespace
