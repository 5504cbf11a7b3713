Imports System.Windows.Forms
Imports Common.Forms
Imports SipTextSearch
Imports LngSelect

Namespace SIP.TextHighlighting

    ''' <summary>
    ''' Edits one Synonym in place. The group is kept so the entry can be removed again on cancel or
    ''' when it is left empty.
    ''' </summary>
    Public Class SynonymDialog
        Inherits SipSimpleForm

        Protected m_syn As Synonym
        Protected m_syngroup As SynonymGroup

        Public Sub New(ByVal syn As Synonym, ByVal group As SynonymGroup)
            m_syn = syn
            m_syngroup = group


            'dieser Aufruf ist für den Designer erforderlich.
            InitializeComponent()

            'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
            Translate()

            ' Restore values 
            txtExpression.Text = m_syn.Expression
            cbRegex.Checked = m_syn.ExpressionIsRegEx
            NudPriority.Value = m_syn.Priority
            cbMarkWholeWord.Checked = m_syn.MarkWholeWord
            cbCaseSensitive.Checked = m_syn.CaseSensitive

            ' CaseSensitive wird nur angezeigt, falls regulärer Ausdruck 
            ' gewählt wurde
            cbCaseSensitive.Enabled = cbRegex.Checked

            ' This runs after the restore above, so a stored CaseSensitive is cleared for
            ' non-regex entries and saved as False on OK.
            If Not cbCaseSensitive.Enabled Then
                cbCaseSensitive.Checked = False
            End If

        End Sub

        Private Sub Translate()
            ' 2448 = "Synonym Settings"
            Me.Text = LocalisationDb.GetLng(2448)
        End Sub

        Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
            ' check for errors
            Dim err As String = ""

            ' Only regular expressions are validated. Return keeps the dialog open with m_syn
            ' unchanged.
            If cbRegex.Checked AndAlso Not TextRegexSearcher.IsValidRegex(Me.txtExpression.Text, err) Then
                ' 2446 = Expression is not a valid regular expression.
                MsgBox(LocalisationDb.GetLng(2446) & Environment.NewLine & err)
                Return
            End If

            If (cbRegex.Checked AndAlso txtExpression.Text.Trim() <> txtExpression.Text) Then
                Dim res As MsgBoxResult
                '2613 = Your regular expression begins or ends with a whitespace. Use trimmed regular expression? 	
                res = MsgBox(LocalisationDb.GetLng(2613), MsgBoxStyle.YesNo Or MsgBoxStyle.Question)
                ' SIP-445
                If res = MsgBoxResult.Yes Then
                    txtExpression.Text = txtExpression.Text.Trim()
                End If
            End If

            ' update syn
            m_syn.Expression = txtExpression.Text
            m_syn.ExpressionIsRegEx = cbRegex.Checked
            ' This cannot overflow, because NudPriority spans exactly the Int32 range.
            m_syn.Priority = CInt(NudPriority.Value)
            m_syn.MarkWholeWord = cbMarkWholeWord.Checked
            m_syn.CaseSensitive = cbCaseSensitive.Checked

            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End Sub

        Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            ' Cancel removes only a synonym that has no saved Expression yet; m_syn keeps its old
            ' values.
            If String.IsNullOrEmpty(m_syn.Expression) Then
                m_syngroup.RemoveItem(m_syn)
            End If
            Me.Close()
        End Sub

        Private Sub cbRegex_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbRegex.CheckedChanged
            ' CaseSensitive wird nur angezeigt, falls regulärer Ausdruck 
            ' gewählt wurde
            cbCaseSensitive.Enabled = cbRegex.Checked

            If Not cbCaseSensitive.Enabled Then
                cbCaseSensitive.Checked = False
            End If
        End Sub


        Private Sub SynonymDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
            ' This tests the saved Expression, not the text box. A synonym closed before OK stored
            ' any text is removed, and so is one saved with empty text.
            If String.IsNullOrEmpty(m_syn.Expression) Then
                ' SIP-226 Neuer Synonym-Eintrag ist leer, also löschen.
                m_syngroup.RemoveItem(m_syn)
            End If
        End Sub
    End Class

End Namespace
