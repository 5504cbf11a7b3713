''' <summary>
''' Filter of the family view by kind of document. LoadKindOfDocuments.InitComponents fills the
''' left grid with the kinds that the families hold (first cell: the key of their document ids in
''' m_docid_dic); the kinds moved to the right grid are kept. OK sends the ids of the kept
''' documents and the documents the view was opened with (Glob.DocIdsLst), which represent a
''' family the filter keeps nothing of.
''' </summary>
Public Class FormFilter
    Inherits Form

    Public Event sendDocIds(ByVal lst As List(Of Long), ByVal representative As List(Of Long))

    ''' <summary>Key of a kind (first cell of its row) -> the ids of its documents.</summary>
    Public m_docid_dic As New Dictionary(Of Long, List(Of Long))

    Friend WithEvents lstAllDcmnts As DataGridView
    Friend WithEvents lstSlctDcmnts As DataGridView
    Friend WithEvents btnAdd As Button
    Friend WithEvents btnRemove As Button
    Friend WithEvents btnOK As LngSelect.LocalisedControls.Button
    Friend WithEvents btnCancel As LngSelect.LocalisedControls.Button

    Public Sub New()
        lstAllDcmnts = NewGrid("lstAllDcmnts", 12)
        lstSlctDcmnts = NewGrid("lstSlctDcmnts", 447)
        btnAdd = New Button With {.Name = "btnAdd", .Text = ">", .Location = New Point(372, 120), .Size = New Size(40, 25)}
        btnRemove = New Button With {.Name = "btnRemove", .Text = "<", .Location = New Point(372, 155), .Size = New Size(40, 25)}
        btnOK = New LngSelect.LocalisedControls.Button With {.Name = "btnOK", .LngId = 122, .Location = New Point(612, 330), .Size = New Size(75, 25)}
        btnCancel = New LngSelect.LocalisedControls.Button With {.Name = "btnCancel", .LngId = 2361, .Location = New Point(697, 330), .Size = New Size(75, 25),
                                                                 .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {lstAllDcmnts, lstSlctDcmnts, btnAdd, btnRemove, btnOK, btnCancel})
        ClientSize = New Size(784, 365)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        CancelButton = btnCancel
        Text = LngSelect.LocalisationDb.GetLng(7055)
    End Sub

    Private Shared Function NewGrid(ByVal name As String, ByVal x As Integer) As DataGridView
        Dim grid As New DataGridView With {.Name = name, .Location = New Point(x, 12), .Size = New Size(325, 305),
            .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .ReadOnly = True, .RowHeadersVisible = False,
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
        grid.Columns.Add("clmKey", "")
        grid.Columns(0).Visible = False
        Return grid
    End Function

    ''' <summary>Moves the selected rows of one grid to the other.</summary>
    Private Shared Sub MoveRows(ByVal source As DataGridView, ByVal target As DataGridView)
        Dim rows As New List(Of DataGridViewRow)
        For Each r As DataGridViewRow In source.SelectedRows
            rows.Add(r)
        Next
        rows.Sort(Function(a, b) a.Index.CompareTo(b.Index))
        For Each r As DataGridViewRow In rows
            Dim values(r.Cells.Count - 1) As Object
            For i As Integer = 0 To values.Length - 1
                values(i) = r.Cells(i).Value
            Next
            target.Rows.Add(values)
            source.Rows.Remove(r)
        Next
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click, lstAllDcmnts.CellDoubleClick
        MoveRows(lstAllDcmnts, lstSlctDcmnts)
    End Sub

    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.Click, lstSlctDcmnts.CellDoubleClick
        MoveRows(lstSlctDcmnts, lstAllDcmnts)
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim kept As New List(Of Long)
        For Each r As DataGridViewRow In lstSlctDcmnts.Rows
            kept.AddRange(m_docid_dic(CLng(r.Cells(0).Value)))
        Next
        Dim representative As New List(Of Long)
        If Glob.DocIdsLst IsNot Nothing Then
            For Each id As Integer In Glob.DocIdsLst
                representative.Add(id)
            Next
        End If
        RaiseEvent sendDocIds(kept, representative)
        DialogResult = DialogResult.OK
    End Sub

End Class
