' Lists searches by id and lets a double click pick one: the chosen row's key goes to SelectedId
' and IsOK becomes True before the form hides. IsOK is reset whenever the form becomes visible,
' and a user close only hides it, so the caller reads both fields after it hides.
Partial Public Class FormPublicSegmentSearch_Unused

    Public IsOK As Boolean = False
    Public SelectedId As Int64 = 0

    Private Sub FormPublicSegmentSearch_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.Icon = System.Drawing.Icon.FromHandle(My.Resources.publicSegments.GetHicon())
    End Sub

    Public Sub Clear()
        Me.ctrlSearchList.Rows.Clear()
    End Sub

    Public Sub AddSearch(ByVal sObj As IxsaLix.Types.Search.[Object])
        ' Rows with id 0 get an empty second column instead of lModTme.
        If sObj.id = 0 Then
            Me.ctrlSearchList.AddRow(sObj.id, New Object() {sObj.name, ""})
        Else
            Me.ctrlSearchList.AddRow(sObj.id, New Object() {sObj.name, sObj.lModTme})
        End If
    End Sub

    Private Sub Me_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            Me.IsOK = False
        End If
    End Sub

    Private Sub ctrlSearchList_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ctrlSearchList.CellDoubleClick
        ' Header clicks have row index -1 and are ignored.
        If e.RowIndex > -1 Then
            Me.SelectedId = Me.ctrlSearchList.ItemByIndex(e.RowIndex).Key
            Me.IsOK = True
            Me.Hide()
        End If
    End Sub

    Private Sub Me_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' A user close is turned into hiding so the instance stays usable and its result fields stay
        ' readable.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

End Class
