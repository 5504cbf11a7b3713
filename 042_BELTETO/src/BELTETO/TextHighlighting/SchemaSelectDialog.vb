Imports Common.Forms

Namespace BELTETO.TextHighlighting

    ''' <summary>
    ''' Lists the schemas converted from an old search database; OK saves the checked ones as
    ''' schema files in the user's application data folder, from where the schema editor opens
    ''' them.
    ''' </summary>
    Public Class SchemaSelectDialog
        Inherits SipSimpleForm

        ''' <summary>
        ''' Holds the converter whose schema dictionary is read twice, once to fill the list and
        ''' once on OK; a list index maps to a schema only while both reads give the values in the
        ''' same order.
        ''' </summary>
        Protected m_converter As cSearchConverter
        Protected m_list As New CheckedListBox
        Protected WithEvents m_btnOk As New Button
        Protected m_btnCancel As New Button

        Public Sub New(ByVal converter As cSearchConverter)
            m_converter = converter
            Name = "SchemaSelectDialog"
            Text = "Import schemas"
            ShowInTaskbar = False
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(300, 300)
            m_list.SetBounds(12, 12, 276, 238)
            m_list.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            m_list.CheckOnClick = True
            ' Every schema starts checked, so OK with no clicks saves them all; the list index
            ' equals the schema's position in the dictionary's Values.
            For Each s As Schema In converter.GetSchemaDict().Values
                m_list.Items.Add(s.Name, True)
            Next
            m_btnOk.SetBounds(116, 262, 80, 26)
            m_btnOk.Text = GetLng(122)
            m_btnCancel.SetBounds(208, 262, 80, 26)
            m_btnCancel.Text = GetLng(24)
            m_btnCancel.DialogResult = DialogResult.Cancel
            ' Closes also where the dialog is not modal.
            AddHandler m_btnCancel.Click, Sub() Close()
            m_btnOk.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            m_btnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            Controls.AddRange(New Control() {m_list, m_btnOk, m_btnCancel})
            CancelButton = m_btnCancel
        End Sub

        Private Sub m_btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_btnOk.Click
            ' Turns the values into an array so that each checked list index can pick its schema
            ' by position.
            Dim schemas As Schema() = m_converter.GetSchemaDict().Values.ToArray()
            Dim basePath As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
            For Each i As Integer In m_list.CheckedIndices
                ' A schema named "Legal" is saved as "Legal.inavhl" after CleanFilename, directly
                ' under the user's application data folder. Two schemas whose cleaned names match
                ' get the same path.
                schemas(i).Save(basePath & "\" & FileTools.CleanFilename(schemas(i).Name & ".inavhl"), False)
            Next
            ' The result is set before Close so that a modal caller reads OK rather than Cancel.
            DialogResult = DialogResult.OK
            Close()
        End Sub
    End Class

End Namespace
