' A modal dialog lets the user check users in a grid, narrowed by a text filter, and returns the
' checked ids or the matching User objects. Each ShowUserForm overload stores the users and
' pre-checked ids in fields before calling ShowDialog, because the Load handler fills the grid
' from those fields. OK sets meIsOK and Cancel does not; both only hide the form, so the overloads
' can read the checked keys afterwards. The model-list overload converts models to User and
' delegates to the id overload.
Option Strict On

Imports IxsaLix.Types

Public Class FormUserList
    Inherits Common.Forms.SipSimpleForm

    Dim meUsrLst() As User = {}
    Dim meChkLst As New List(Of Long)
    Dim meIsOK As Boolean = False

    Public Function ShowUserForm(ByVal usr() As User, ByVal chkLst As List(Of Long), _
                                 ByRef outChkLst As List(Of Long)) As Boolean

        meUsrLst = usr
        meChkLst = chkLst
        Me.ShowDialog()
        ' The checked keys are read even after Cancel; the Boolean result tells the caller whether
        ' to use them.
        outChkLst = Me.lstUsr.CheckedKeys(0)
        Return meIsOK
    End Function

    Public Function ShowUserForm(ByVal usr() As User, ByVal chkLst As List(Of Long), _
                                 ByRef outUsrLst() As User) As Boolean

        meUsrLst = usr
        meChkLst = chkLst

        Me.ShowDialog()

        Try
            ' The upper bound is count minus one, so with nothing checked this is an empty array.
            Dim meOutUsrLst(lstUsr.CheckedKeys(0).Count - 1) As User

            For z As Integer = 0 To lstUsr.CheckedKeys(0).Count - 1
                For n As Integer = 0 To meUsrLst.Length - 1
                    ' Each checked id is matched by a linear search over the users; an id with no
                    ' match leaves Nothing in its slot.
                    If meUsrLst(n).Id = lstUsr.CheckedKeys(0)(z) Then
                        meOutUsrLst(z) = meUsrLst(n)
                        Exit For
                    End If
                Next
            Next
            outUsrLst = meOutUsrLst
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            ' On an exception outUsrLst is never assigned, so the caller keeps whatever it passed
            ' in.
            Return False
        End Try

        Return meIsOK

    End Function

    Private Sub FormUserList_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = Drawing.Icon.FromHandle(My.Resources.User.GetHicon)
        lstUsr.AutomaticCheck = False
        InitUserList()
        ' meIsOK is cleared on load, so only an OK click after that makes the overloads return
        ' True.
        meIsOK = False
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        meIsOK = True
        ' Hide ends ShowDialog without disposing the form, so the callers can still read
        ' lstUsr.CheckedKeys(0) after it returns.
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Hide()
    End Sub

    Private Sub InitUserList()
        ' Invoke runs the fill on the thread that owns the form's handle.
        Me.Invoke(New MethodInvoker(AddressOf INVOKE_InitUserList))
    End Sub

    Private Sub INVOKE_InitUserList()
        For Each usr In meUsrLst
            ' The user's Id goes in as the row's key, which is what CheckedKeys returns and what
            ' Rows(usr.Id) uses below; cell 0 is the check box, starting unchecked.
            lstUsr.Rows.Add(usr.Id, New Object() {False, usr.Name, usr.PreName, _
                                              usr.SurName, usr.Email})
            If meChkLst.Contains(usr.Id) Then
                lstUsr.Rows(usr.Id).Cells(0).Value = True
            End If
        Next
        lstUsr.Sort(lstUsr.Columns(1), ComponentModel.ListSortDirection.Ascending)
    End Sub

    Private Sub txtFilter_TextChanged(sender As Object, e As EventArgs) Handles txtFilter.TextChanged
        ' An empty filter is contained in every string, so clearing the box shows all rows again.
        Dim meFilter As String = txtFilter.Text.Trim.ToLower
        Dim meStringLst() As String
        Dim meIsVisible As Boolean

        For Each jr As Common.Controls.SipViewRow In lstUsr.Rows
            ' Convert.ToString turns an empty cell into an empty string, so the Trim below cannot
            ' fail; for example, the filter "mi" shows a row whose surname is "Smith".
            meStringLst = New String() {Convert.ToString(jr.Cells(1).Value), Convert.ToString(jr.Cells(2).Value), Convert.ToString(jr.Cells(3).Value), Convert.ToString(jr.Cells(4).Value)}
            meIsVisible = False
            For Each s In meStringLst
                If s.Trim.ToLower.Contains(meFilter) Then
                    meIsVisible = True
                    Exit For
                End If
            Next
            jr.Visible = meIsVisible
        Next
    End Sub

    Private Sub List_KeyDown(sender As Object, e As KeyEventArgs) Handles lstUsr.KeyDown
        SBDocComment.CheckRows(e.KeyCode, DirectCast(sender, Common.Controls.SipExtendedView))
    End Sub

    Private Sub List_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles lstUsr.CellMouseClick
        SBDocComment.CheckRowsOnClick(DirectCast(sender, Common.Controls.SipExtendedView), e.RowIndex, e.ColumnIndex)
    End Sub

    ''' <summary>
    ''' The form the publishing windows use: the users to offer, and the users shown as checked,
    ''' which holds the checked users after OK.
    ''' </summary>
    Public Function ShowUserForm(ByVal usr As List(Of VelneZa.User.Model), ByRef visible As List(Of VelneZa.User.Model)) As Boolean
        ' The ids of the models passed in visible become the pre-checked ids.
        Dim chkLst As New List(Of Long)
        For Each m As VelneZa.User.Model In visible
            chkLst.Add(m.Id)
        Next
        Dim users As New List(Of User)
        For Each m As VelneZa.User.Model In usr
            users.Add(New User(m.Id, m.Name) With {.PreName = m.PreName, .SurName = m.SurName, .Email = m.Email})
        Next
        Dim outChkLst As New List(Of Long)
        If Not ShowUserForm(users.ToArray, chkLst, outChkLst) Then Return False
        ' The result keeps the order of usr, not the order of checking.
        visible = usr.FindAll(Function(m) outChkLst.Contains(m.Id))
        Return True
    End Function
End Class
