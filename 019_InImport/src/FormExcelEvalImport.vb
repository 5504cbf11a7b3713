''' <summary>
''' The review list of an evaluation import: ExcelEvalImport.ImportEval fills lstEvalImport with one
''' row per sheet row (document number, comment, status picture, status text and the hidden status,
''' member and document ids; an unknown document or status in red) and shows the window. Import
''' writes each row whose document and status are known to the server as a new document comment
''' and sets showImport, which ImportEval returns; Cancel writes nothing.
''' </summary>
Public Class FormExcelEvalImport
    Public usr As IxsaLix.Types.User
    Public showImport As Boolean

    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
        For Each row As DataGridViewRow In lstEvalImport.RowsOrg
            Dim docId As Long = CLng(row.Cells("clmnDocId").Value)
            Dim statId As Long = CLng(row.Cells("clmnStatId").Value)
            If docId <> 0 AndAlso statId <> 0 Then
                VelneZa.ServerDocComment.AddComment(docId, CLng(row.Cells("clmnMemId").Value), statId, CStr(row.Cells("clmnCmt").Value))
            End If
        Next
        showImport = True
        Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Close()
    End Sub
End Class
