' Shows which users hold rights on one saved search and lets the current user change those rights
' in a keyed grid. Show stores the search id and the caller's own right, then InitList reads the
' stored rights, resolves the user names on the server and fills one row per user. Each row's
' permission dropdown writes a change straight back through SearchObject. Users are added by
' typing a name into a placeholder row keyed -99, or by picking them from the full server user
' list. After each addition the placeholder is rebuilt so that it stays the last row.
Imports LngSelect.LocalisationDb
Imports Common.Diagnostics.ErrorReporting
Imports Common.Controls
Imports IxsaLix.Types
Imports Common.Data


Imports VelneZa.SimpleInterface
Imports Usr = IxsaLix.Types.User
Imports Common.Controls.Constants

Public Class FormPublishSearch

#Region " Variable declaration"

    ''' <summary>
    ''' Created on first use by the SearchObject property; use that property rather than this field.
    ''' </summary>
    Private meSearchObject As InGlobSearch.Itf = Nothing

    Private actSrchId As Long = 0
    ''' <summary>
    ''' The current user's own right on the search. Any value below 2 locks every editable dropdown.
    ''' </summary>
    Private actUsrPms As Long = 0

    'If the form is closed, then set also this var to true
    Private isClosed As Boolean = False

#End Region

    Public Sub New()
        Me.InitializeComponent()
        Me.colUsrNme.HeaderText = GetLng(1649)
        Me.colName.HeaderText = GetLng(1480)
        Me.colPreNme.HeaderText = GetLng(1481)
        Me.colCmp.HeaderText = GetLng(1714)
        Me.colPms.HeaderText = GetLng(1051)
    End Sub

    Private Sub FormPublishSearch_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.isClosed = True
    End Sub

    Private Sub FormPublishSearch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = Icon.FromHandle(My.Resources.disk.GetHicon)
    End Sub

    ''' <summary>
    ''' The form is shown before the ids are stored. InitList receives the search id as an argument
    ''' and only reads Me.actSrchId after the assignment below.
    ''' </summary>
    Public Overloads Sub Show(ByVal frmParent As Form, ByVal inSrchId As Long, ByVal inActUsrPms As Long)
        Me.isClosed = False
        MyBase.Show(frmParent)
        Me.actSrchId = inSrchId
        Me.actUsrPms = inActUsrPms
        Me.InitList(inSrchId)
    End Sub

    Private Sub InitList(ByVal inSrchId As Long)
        ' The stored rights come back as XML with a "usrPms" table, one record per user and
        ' search.
        Dim pmsMngr As New XML.Manager(Convert.ToString(SearchObject.GetUserPms6(inSrchId)))

        Dim usrList As New Dictionary(Of Integer, Integer)

        Dim usrs(-1) As User
        Dim usrNames(-1) As String

        If pmsMngr.IsValid Then
            If pmsMngr.SetTable("usrPms") Then
                Do While Not pmsMngr.EOF
                    ' Only records whose idx matches this search are kept. A user id appearing
                    ' twice for this search would make Dictionary.Add throw.
                    If pmsMngr.ValNum("idx") = Me.actSrchId Then
                        ' The names array grows by one slot for each matching record.
                        ReDim Preserve usrNames(usrNames.Length)
                        usrNames(usrNames.Length - 1) = pmsMngr.ValStr("usrnme")

                        usrList.Add(pmsMngr.ValNum("usrid"), pmsMngr.ValNum("pms"))
                    End If

                    pmsMngr.MoveNext()
                Loop
            End If

        End If

        If usrNames.Length > 0 Then

            ' The names are resolved on the server into User objects, which supply the ids used to
            ' look up each right in usrList.
            usrs = ServerUserChecker.GetExistingUsers(usrNames)
            For Each usr As User In usrs
                ' The logged-in user is never listed, so their own right cannot be changed here.
                If usr.Id <> MeGlob.Glob.User.Id Then
                    Me.AddRow(usr, usrList.Item(usr.Id), Me.actUsrPms)
                End If
            Next
        End If

        Me.SetEmptyRow()
    End Sub

    Private Sub AddRow(ByVal tUsr As User, ByVal pms As Long, ByVal InActUserPms As Long)
        Dim key As Long = -1

        ' Rows are keyed by user id, so later lookups such as Rows.Item(tUsr.Id) find the row by
        ' user rather than by position.
        Me.lstOrgUsrLst.Rows.Add(tUsr.Id, New Object() {tUsr.Name, tUsr.SurName, tUsr.PreName, tUsr.Company, "pms"})

        Dim cell As SipDropDownCell = CType(Me.lstOrgUsrLst.Rows.Item(tUsr.Id).Cells.Item("colPms"), SipDropDownCell)

        ' A stored right of 4 is shown as a fixed localized label and cannot be edited. Any other
        ' value gets a write/read/none dropdown.
        If pms = 4 Then
            cell.Value = GetLng(1057)
            cell.ReadOnly = True
        Else
            ' Each item's Name holds the numeric right. For example, a stored pms of 1 selects
            ' "read" because "1" equals pms.ToString.
            cell.Items.Add("write").Name = "2"
            cell.Items.Add("read").Name = "1"
            cell.Items.Add("<none>").Name = "0"

            For Each itm As System.Windows.Forms.ToolStripMenuItem In cell.Items
                If itm.Name.Equals(pms.ToString) Then cell.SelectItem(itm)
            Next

            ' For example, if actUsrPms is 1 (read), every dropdown is shown but cannot be
            ' changed.
            If InActUserPms < 2 Then cell.ReadOnly = True
        End If

        ' The handler is attached even to read-only cells.
        AddHandler cell.ItemSelected, AddressOf Me.DropDownCell_ItemSelected
    End Sub

    Private Sub DropDownCell_ItemSelected(ByVal sender As Object, ByVal key As Long)
        ' The row's key is the user id. The key passed by the dropdown event is stored as that
        ' user's new right on the current search.
        Me.SetSearchPms(Me.actSrchId, Me.lstOrgUsrLst.Rows.ItemByIndex(sender.OwningRow.Index).Key, key)
    End Sub

    Private Sub SetSearchPms(ByVal srchId As Long, ByVal usrId As Long, ByVal pms As Long)
        ' Builds a one-record "usrPms" table, so each call sends exactly one user's right for one
        ' search.
        Dim pmsMngr As New XML.Manager

        pmsMngr.AddTable("usrPms")
        pmsMngr.AddField("usrId")
        pmsMngr.AddField("pms")
        pmsMngr.AddField("idx")

        pmsMngr.AddNew()

        pmsMngr.ValNum("usrId") = usrId
        pmsMngr.ValNum("pms") = pms
        pmsMngr.ValNum("idx") = srchId

        SearchObject.SetUsrPms6(pmsMngr.Source)
    End Sub

    Private Sub SetEmptyRow()
        Dim key As Long = -1

        ' Any existing placeholder is removed first, so re-adding it puts it back at the end of
        ' the grid after newly added users.
        Dim r As DataGridViewRow = Me.lstOrgUsrLst.Rows.Item(-99)


        If Not r Is Nothing Then
            Me.lstOrgUsrLst.Rows.Remove(r)
        End If

        Me.lstOrgUsrLst.Rows.Add(-99, New Object() {"<" & GetLng(2322) & ">", "", "", "", ""}, "")
        Dim cell As SipDropDownCell = CType(Me.lstOrgUsrLst.Rows.Item(-99).Cells.Item("colPms"), SipDropDownCell)
        cell.ReadOnly = True
    End Sub


    Private Sub lstOrgUsrLst_CancelRowEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.QuestionEventArgs) Handles lstOrgUsrLst.CancelRowEdit

    End Sub

    Private Sub lstOrgUsrLst_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles lstOrgUsrLst.CellClick
        If e.RowIndex > -1 Then
            ' Rows are looked up by position here and identified by their key.
            Dim key As Long = lstOrgUsrLst.Rows.ItemByIndex(e.RowIndex).Key
            Dim n As DataGridViewRow = Nothing

            ' Clicking the placeholder clears its name cell and opens it for typing at once.
            If key = -99 Then 'new User
                n = Me.lstOrgUsrLst.Rows.Item(-99)

                If Not n Is Nothing Then
                    n.Cells.Item("colUsrNme").Value = ""
                    n.Cells.Item("colUsrNme").Selected = True

                    lstOrgUsrLst.BeginEdit(False)
                End If
            End If
        End If
    End Sub


    Private Sub lstOrgUsrLst_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles lstOrgUsrLst.CellEndEdit
        Dim dgvCell As DataGridViewCell = Me.lstOrgUsrLst.Rows.ItemByIndex(e.RowIndex).Cells.Item(e.ColumnIndex)

        If Not dgvCell.Value Is Nothing Then
            Dim usrNme As String = dgvCell.Value.ToString.Trim

            If usrNme.Length > 0 Then
                Dim usrs() As User
                Dim usrNames(0) As String
                usrNames(0) = usrNme

                usrs = ServerUserChecker.GetExistingUsers(usrNames)

                ' The typed user is added only if the server knows the name, it is not the
                ' logged-in user, and no row with that id exists yet.
                If Not usrs Is Nothing AndAlso usrs.Length <> 0 AndAlso usrs(0).Id <> MeGlob.Glob.User.Id AndAlso Me.lstOrgUsrLst.Rows.Item(usrs(0).Id) Is Nothing Then
                    ' A newly typed user is added with no right (0), editable as the own right allows.
                    AddRow(usrs(0), 0, Me.actUsrPms)
                End If
            Else
                ' Empty or blank input discards the edit instead of looking up a user.
                Me.lstOrgUsrLst.CancelEdit()
            End If

            ' The placeholder is rebuilt later rather than inside this end-edit handler, so no
            ' rows are removed or added while this handler is still running.
            Me.SetEmptyRowDelayed()
        End If
    End Sub

    Private Sub SetEmptyRowDelayed()

        ' A short-lived thread waits briefly and then posts SetEmptyRow back to the grid's UI
        ' thread.
        Dim thrd As New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf Me.SetEmptyRowInThread))
        thrd.Start()

    End Sub

    Private Sub SetEmptyRowInThread()
        Try

            Threading.Thread.Sleep(10)
            ' Skips posting once the form has closed. Any exception from the wait or the post is
            ' reported rather than thrown.
            If Not Me.isClosed Then
                Me.lstOrgUsrLst.BeginInvoke(New MethodInvoker(AddressOf SetEmptyRow))
            End If
        Catch ex As Exception
            ReportError(ex)
        End Try
    End Sub

    Private Sub lstOrgUsrLst_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstOrgUsrLst.KeyDown
        If e.KeyCode = Keys.Escape Then
            'cancel edit
            Me.lstOrgUsrLst.CancelEdit()
        End If
    End Sub

    Private ReadOnly Property SearchObject() As InGlobSearch.Itf
        Get
            ' The object is initialized once with the search database path and the current user
            ' id, then reused for every read and write.
            If Me.meSearchObject Is Nothing Then
                Me.meSearchObject = New InGlobSearch.Itf
                Me.meSearchObject.Init(MeGlob.Glob.SearchDbPath, MeGlob.Glob.User.Id)
            End If
            Return Me.meSearchObject
        End Get
    End Property

    Private Sub btnShowUsr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowUsr.Click
        Dim userForm As New FormUserList

        Try
            Dim usrList(-1) As User
            Dim exist As Boolean = False

            ' The picker is offered every server user from GetUsrList. The users picked there are
            ' returned in usrList.
            If userForm.ShowUserForm(Me.GetUsrList, New List(Of Long), usrList) Then
                Dim i As Integer
                For i = 0 To usrList.Length - 1
                    Dim curRow As DataGridViewRow
                    For Each curRow In Me.lstOrgUsrLst.Rows
                        ' Column 0 holds the user name, so a picked user whose name is already
                        ' listed is skipped.
                        If curRow.Cells.Item(0).Value = usrList(i).Name Then
                            exist = True
                            Exit For
                        End If
                    Next

                    ' Users picked from the list start with no right (0), like users typed into
                    ' the placeholder.
                    If Not exist Then Me.AddRow(usrList(i), 0, Me.actUsrPms)

                    exist = False
                Next
            End If

            Me.SetEmptyRowDelayed()
        Catch ex As Exception

            ReportError(ex)
        End Try
    End Sub

    Public Function GetUsrList() As User()
        Dim usrList As New List(Of User)

        Dim infoMngr As New XML.Manager
        infoMngr.AddTable("info")
        infoMngr.AddField("action")
        infoMngr.AddNew()
        ' The request is one "info" record whose action field is set to 4.
        infoMngr.ValNum("action") = 4

        Dim answer As String = GetServerResponse(VelneZa.ServerObject.Type.UserConfig, infoMngr.Source)

        infoMngr = New XML.Manager(answer)

        ' An invalid answer, or one without a "Usr" table, yields an empty array.
        If infoMngr.IsValid AndAlso infoMngr.SetTable("Usr") Then
            Do While Not infoMngr.EOF
                Dim usr As New User(infoMngr.ValNum("usrId"), infoMngr.ValStr("usrNme"))
                usr.Email = infoMngr.ValStr("email")
                usr.SurName = infoMngr.ValStr("nme")
                usr.PreName = infoMngr.ValStr("preNme")

                usrList.Add(usr)

                infoMngr.MoveNext()
            Loop
        End If

        Return usrList.ToArray
    End Function

End Class
