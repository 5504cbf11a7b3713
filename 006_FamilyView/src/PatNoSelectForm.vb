''' <summary>
''' Asks for a list of patent numbers (one a line, or separated by commas, semicolons or blanks,
''' e.g. "EP1120001B1"); the family view then selects the documents they name.
''' </summary>
Public Class PatNoSelectForm
    Inherits Form

    Friend WithEvents txtPatNo As TextBox
    Friend WithEvents btnOK As LngSelect.LocalisedControls.Button
    Friend WithEvents btnCancel As LngSelect.LocalisedControls.Button

    Public Sub New()
        txtPatNo = New TextBox With {.Name = "txtPatNo", .Multiline = True, .ScrollBars = ScrollBars.Vertical, .AcceptsReturn = True,
                                     .Location = New Point(12, 12), .Size = New Size(360, 200)}
        btnOK = New LngSelect.LocalisedControls.Button With {.Name = "btnOK", .LngId = 122, .Location = New Point(216, 222), .Size = New Size(75, 25),
                                                             .DialogResult = DialogResult.OK}
        btnCancel = New LngSelect.LocalisedControls.Button With {.Name = "btnCancel", .LngId = 2361, .Location = New Point(297, 222), .Size = New Size(75, 25),
                                                                 .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {txtPatNo, btnOK, btnCancel})
        ClientSize = New Size(384, 257)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        CancelButton = btnCancel
        Text = LngSelect.LocalisationDb.GetLng(2847)
    End Sub

End Class
