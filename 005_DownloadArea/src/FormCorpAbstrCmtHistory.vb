' Shows a modal dialog that lists the comment history of one family member, which is fetched from
' the server on a background thread. Show stores the user, makes sure the window handle exists,
' starts the load and then blocks in ShowDialog. The worker fills a dictionary that is keyed by a
' running number, then hands the grid refill to the UI thread. A row click reads its key back from
' that dictionary to show the full comment.
Imports System.Threading
Imports Common
Imports VelneZa
Imports VelneZa.User

Public Class FormCorpAbstrCmtHistory

#Region "private member"

    ''' <summary>
    ''' Keys are 1-based positions in the order the server returned the comments, so three comments
    ''' get keys 1, 2 and 3.
    ''' </summary>
    Private meCommentList As New Dictionary(Of Long, FamilyComment)
    Private meUser As Model = New VelneZa.User.Model(-1, "<UNDEFINED>")

#End Region

#Region "Singleton"

    Private Shared _instance As FormCorpAbstrCmtHistory

    Public Shared ReadOnly Property Instance() As FormCorpAbstrCmtHistory
        Get
            If (_instance Is Nothing) Then
                _instance = New FormCorpAbstrCmtHistory()
            End If
            Return _instance
        End Get
    End Property

#End Region

    Private Sub FormCorpAbstrCmtHistory_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Icon = Icon.FromHandle(My.Resources.history.GetHicon())
    End Sub

    Public Overloads Sub Show(ByVal memId As Long, ByVal famId As Long, ByVal inUser As Model, ByVal parForm As System.Windows.Forms.Form)
        meUser = inUser
        ' The handle is made before the worker starts, so that a list the server sends before the
        ' dialog shows still reaches the grid.
        If Not IsHandleCreated Then CreateHandle()
        ' Load history of comments for choosen member of this family
        InitList(memId, famId)
        Me.ShowDialog(parForm)
    End Sub

    Private Sub InitList(ByVal memId As Long, ByVal famId As Long)
        ' The shared Instance can be shown many times, so the previous member's comments are
        ' dropped here.
        meCommentList.Clear()
        Dim threadFncCall As New Thread(Sub()
                                            THREAD_InitList(memId, famId)
                                        End Sub)
        threadFncCall.Name = "InitList"
        threadFncCall.Start()
    End Sub

    Private Sub THREAD_InitList(ByVal memId As Long, ByVal famId As Long)

        Try
            Dim commentHistory As FamCommentList = ServerDocComment.GetCommentHistory(memId, famId)
            Dim nr As Long = 0
            For Each cment As FamilyComment In commentHistory
                nr += 1
                ' The worker writes this dictionary, and the UI thread reads it only after the
                ' Invoke in ShowList.
                meCommentList.Add(nr, cment)
            Next

            ShowList()

        Catch ex As Exception

            ' The message box is raised from the worker thread, not from the dialog's UI thread.
            MsgBox(ex.Message)

        End Try

    End Sub

    Private Sub ShowList()
        If IsHandleCreated Then
            ' Invoke moves the grid update onto the UI thread. It is skipped while the form has no
            ' handle, because Invoke needs a window handle.
            lstCmt.Invoke(New MethodInvoker(Sub()
                                                INVOKE_ShowList()
                                            End Sub))
        End If
    End Sub

    Private Sub INVOKE_ShowList()

        lstCmt.Rows.Clear()
        For Each _member As KeyValuePair(Of Long, FamilyComment) In meCommentList
            ' Each row keeps its dictionary key, which lstCmt_CellClick uses to find the comment.
            lstCmt.AddRow(CInt(_member.Key), New Object() {_member.Value.LastModified, _member.Value.LastModUser.Name, _member.Value.Comment})
        Next

        lstCmt.Sort(lstCmt.Columns(0), System.ComponentModel.ListSortDirection.Descending)
        ' No row stays selected, so txtCmt changes only when a row is clicked.
        lstCmt.ClearSelection()

    End Sub

    Private Sub lstCmt_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles lstCmt.CellClick
        ' A RowIndex of -1 means the header was clicked, which has no comment.
        If e.RowIndex > -1 Then
            Dim row As RentaRia.DataGridViewRowExt = CType(lstCmt.Rows(e.RowIndex), RentaRia.DataGridViewRowExt)
            txtCmt.Text = meCommentList(row.Key).Comment
        End If
    End Sub

End Class
