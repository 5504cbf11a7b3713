Imports Common.Forms

Namespace SIP.TextHighlighting

    ''' <summary>
    ''' Takes a list of terms, one or more a line (a quoted line is one phrase), into a new or an
    ''' existing group of the schema.
    ''' </summary>
    Public Class SynonymImportDialog
        Inherits SipSimpleForm

        ''' <summary>
        ''' Kept for the OK handler, which reads the schema's group list again to map the chosen
        ''' entry to a group or to create a new one.
        ''' </summary>
        Protected m_schema As Schema
        Protected m_txtTerms As New TextBox
        Protected m_cmbGroup As New ComboBox
        Protected WithEvents m_btnOk As New Button
        Protected m_btnCancel As New Button

        ''' <summary>
        ''' group is the group offered first; Nothing offers a new group.
        ''' </summary>
        Public Sub New(ByVal schema As Schema, ByVal group As SynonymGroup)
            m_schema = schema
            Name = "SynonymImportDialog"
            Text = GetLng(2459)
            ShowInTaskbar = False
            ClientSize = New Size(320, 300)
            m_cmbGroup.SetBounds(12, 12, 296, 21)
            m_cmbGroup.DropDownStyle = ComboBoxStyle.DropDownList
            ' The first entry stands for a new group, so group k of GetAllItems sits at index k +
            ' 1; the OK handler undoes this offset.
            m_cmbGroup.Items.Add(GetLng(2465))
            For Each grp As SynonymGroup In schema.GetAllItems()
                m_cmbGroup.Items.Add(grp.Name)
            Next
            ' IndexOf gives -1 when group is Nothing or not among the schema's groups, and -1 + 1
            ' selects the new-group entry; the group at array index 2 selects entry 3.
            m_cmbGroup.SelectedIndex = Math.Max(0, Array.IndexOf(schema.GetAllItems(), group) + 1)
            m_txtTerms.Multiline = True
            m_txtTerms.ScrollBars = ScrollBars.Vertical
            m_txtTerms.SetBounds(12, 42, 296, 210)
            m_btnOk.SetBounds(136, 262, 80, 26)
            m_btnOk.Text = GetLng(122)
            m_btnCancel.SetBounds(228, 262, 80, 26)
            m_btnCancel.Text = GetLng(24)
            ' Set so that ShowDialog reports Cancel when this button closes the dialog.
            m_btnCancel.DialogResult = DialogResult.Cancel
            ' Closes also where the dialog is not modal.
            AddHandler m_btnCancel.Click, Sub() Close()
            Controls.AddRange(New Control() {m_cmbGroup, m_txtTerms, m_btnOk, m_btnCancel})
            CancelButton = m_btnCancel
        End Sub

        Private Sub m_btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_btnOk.Click
            ' Blank and whitespace-only lines are dropped; if none remain, no group is made or
            ' changed, but the dialog still ends with OK.
            Dim lines As String() = m_txtTerms.Lines.Where(Function(l) l.Trim().Length > 0).ToArray()
            If lines.Length > 0 Then
                Dim grp As SynonymGroup
                If m_cmbGroup.SelectedIndex > 0 Then
                    ' SelectedIndex - 1 undoes the offset of the new-group entry, relying on
                    ' GetAllItems keeping the order it had when the list was filled.
                    grp = m_schema.GetAllItems()(m_cmbGroup.SelectedIndex - 1)
                Else
                    grp = m_schema.CreateNewItem()
                    ' The new group is named after the first kept line, with blanks and then all
                    ' leading and trailing quotes removed: a line "solar cell" in quotes gives the
                    ' name solar cell.
                    grp.Name = lines(0).Trim().Trim(""""c)
                End If
                For Each line As String In lines
                    ' Every kept line, including the one that named a new group, goes into the
                    ' group trimmed.
                    grp.AddSynonymsFromText(line.Trim())
                Next
            End If
            DialogResult = DialogResult.OK
            Close()
        End Sub
    End Class

End Namespace
