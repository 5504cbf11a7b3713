Imports Common.Forms
Imports TF = SIP.TextFormatting

Namespace BELTETO.TextHighlighting

    ''' <summary>
    ''' Edits the name, the colours and the font of a synonym group; OK writes them to the group.
    ''' </summary>
    Public Class SynonymGroupDialog
        Inherits SipSimpleForm

        ''' <summary>
        ''' The group is only written in the OK handler. Until then, every edit lives only in the
        ''' controls, so Cancel or closing leaves the group as it was.
        ''' </summary>
        Protected m_group As SynonymGroup
        Protected m_txtName As New TextBox
        ''' <summary>
        ''' The two colour buttons also hold the dialog's colour state: the chosen text colour is
        ''' m_btnFore.ForeColor and the background is m_btnBack.BackColor, and OK reads them back
        ''' from there.
        ''' </summary>
        Protected WithEvents m_btnFore As New Button
        Protected WithEvents m_btnBack As New Button
        Protected m_chkBold As New CheckBox
        Protected m_chkItalic As New CheckBox
        Protected m_chkUnderlined As New CheckBox
        Protected m_chkStrikeOut As New CheckBox
        Protected m_chkVisible As New CheckBox
        Protected WithEvents m_btnOk As New Button
        Protected m_btnCancel As New Button

        Public Sub New(ByVal group As SynonymGroup)
            m_group = group
            Name = "SynonymGroupDialog"
            Text = GetLng(2432)
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            ShowInTaskbar = False
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(300, 230)

            m_txtName.SetBounds(12, 12, 276, 20)
            m_txtName.Text = group.Name
            m_btnFore.SetBounds(12, 44, 130, 24)
            m_btnFore.Text = "Text colour"
            m_btnBack.SetBounds(158, 44, 130, 24)
            m_btnBack.Text = "Background"
            ' AddCheckBox puts each box into Controls itself, which is why the check boxes are
            ' missing from the AddRange below.
            AddCheckBox(m_chkBold, "Bold", 12, 80, group.Style.Bold)
            AddCheckBox(m_chkItalic, "Italic", 158, 80, group.Style.Italic)
            AddCheckBox(m_chkUnderlined, "Underlined", 12, 108, group.Style.Underlined)
            AddCheckBox(m_chkStrikeOut, "Strikeout", 158, 108, group.Style.StrikeOut)
            AddCheckBox(m_chkVisible, "Visible", 12, 136, group.Visible)
            m_btnOk.SetBounds(116, 192, 80, 26)
            m_btnOk.Text = GetLng(122)
            m_btnCancel.SetBounds(208, 192, 80, 26)
            m_btnCancel.Text = GetLng(24)
            m_btnCancel.DialogResult = DialogResult.Cancel
            ' Closes also where the dialog is not modal.
            AddHandler m_btnCancel.Click, Sub() Close()
            Controls.AddRange(New Control() {m_txtName, m_btnFore, m_btnBack, m_btnOk, m_btnCancel})
            ' Enter runs the OK handler, so the name box commits the edit as well.
            AcceptButton = m_btnOk
            CancelButton = m_btnCancel
            ' Loads the group's current colours into the buttons before the user picks any.
            ShowColors(group.Style.ForeColor.WindowsColor, group.Style.BackColor.WindowsColor)
        End Sub

        Private Sub AddCheckBox(ByVal chk As CheckBox, ByVal caption As String, ByVal x As Integer, ByVal y As Integer, ByVal value As Boolean)
            chk.SetBounds(x, y, 130, 22)
            chk.Text = caption
            chk.Checked = value
            Controls.Add(chk)
        End Sub

        ''' <summary>
        ''' Both buttons show the colours as the text will have them.
        ''' </summary>
        Private Sub ShowColors(ByVal fore As Color, ByVal back As Color)
            ' Both buttons get the same pair, so each shows the text colour on the background
            ' colour. A new choice must pass in the colour that is not being changed.
            m_btnFore.ForeColor = fore
            m_btnFore.BackColor = back
            m_btnBack.ForeColor = fore
            m_btnBack.BackColor = back
        End Sub

        Private Sub m_btnFore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_btnFore.Click
            Using dlg As New ColorDialog
                ' The picker opens on the current colour; if it is cancelled, the buttons keep
                ' what they had.
                dlg.Color = m_btnFore.ForeColor
                If dlg.ShowDialog(Me) = DialogResult.OK Then ShowColors(dlg.Color, m_btnBack.BackColor)
            End Using
        End Sub

        Private Sub m_btnBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_btnBack.Click
            Using dlg As New ColorDialog
                dlg.Color = m_btnBack.BackColor
                If dlg.ShowDialog(Me) = DialogResult.OK Then ShowColors(m_btnFore.ForeColor, dlg.Color)
            End Using
        End Sub

        Private Sub m_btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_btnOk.Click
            ' st is the group's own style object, so each assignment below changes the group at
            ' once and may raise its StyleChanged event.
            Dim st As TF.FormatStyle = m_group.Style
            m_group.Name = m_txtName.Text
            ' A new FormatColor is assigned on every OK. The colour setters raise StyleChanged
            ' each time, even when the colour is the same.
            st.ForeColor = New TF.FormatColor(m_btnFore.ForeColor)
            st.BackColor = New TF.FormatColor(m_btnBack.BackColor)
            st.Bold = m_chkBold.Checked
            st.Italic = m_chkItalic.Checked
            st.Underlined = m_chkUnderlined.Checked
            st.StrikeOut = m_chkStrikeOut.Checked
            ' Visible is written only when the group belongs to a schema; otherwise the check
            ' box's state is dropped.
            If m_group.Schema IsNot Nothing Then m_group.Visible = m_chkVisible.Checked
            DialogResult = DialogResult.OK
            Close()
        End Sub
    End Class

End Namespace
