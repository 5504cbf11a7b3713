' Lets the user see and change which other users may access a result set, and at what level,
' through a grid with one permission drop-down per user. Show stores the result id and the
' ownership flag, InitList loads the published users and their permission table from the server
' and fills the grid, and then the form opens modally. Each drop-down change is committed at once
' and written to the server by SetRstPms. The add-user button merges users picked in a separate
' list form into the grid. The active user's own level, kept in _actPms, decides which rows are
' editable.
Imports VelneZa.User
Imports RentaRia

Public Class FormPublishResultSet

#Region "Member Var"

    Private Delegate Sub SetEmptyRowDelegate()

    ''' <summary>
    ''' Result set whose publication is shown; set by Show before InitList reads it.
    ''' </summary>
    Private resultId As Long
    Private isOwner As Boolean = False
    Private _isClosed As Boolean = False
    ''' <summary>
    ''' Users that currently have a grid row, excluding the active user; handed to the user-list
    ''' dialog and read back after it closes.
    ''' </summary>
    Private _visibleUsers As List(Of VelneZa.User.Model) = New List(Of VelneZa.User.Model)
    ''' <summary>
    ''' Active user's level as InitList computed it (0 none, 4 owner, otherwise the stored value),
    ''' reused so rows added later get the same edit rights.
    ''' </summary>
    Private _actPms As Long = 0

#End Region


#Region "Constuctor"

    Public Sub New()
        InitializeComponent()
        Translate()

        ' EditOnEnter opens the permission drop-down on the first click instead of needing a
        ' second click to enter edit mode.
        lstOrgUsrLst.EditMode = DataGridViewEditMode.EditOnEnter
        ' Item order matters: AddRow and the change handler use the item index as the permission
        ' value (0 none, 1 read, 2 write).
        Me.colPms.Items.AddRange(New Object() {"<none>", "read", "write"})

        Me.colUsrNme.ReadOnly = True
        Me.colName.ReadOnly = True
        Me.colPreNme.ReadOnly = True
        Me.colCmp.ReadOnly = True
        Me.colPms.ReadOnly = False
        Me.colPms.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
    End Sub

#End Region

#Region "Form Event Handlers"

    Private Sub FormPublishResultSet_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = Icon.FromHandle(My.Resources.set_2.GetHicon())

        Translate()
    End Sub

    Public Sub Translate()

        colUsrNme.HeaderText = LngSelect.My.Resources.strings.username
        colName.HeaderText = LngSelect.My.Resources.strings.name
        colPreNme.HeaderText = LngSelect.My.Resources.strings.firstName
        colCmp.HeaderText = LngSelect.My.Resources.strings.company
        colPms.HeaderText = LngSelect.My.Resources.strings.permissions

    End Sub


    ''' <summary>
    ''' Four columns get 20% of the grid width each and the permission column auto-sizes into the
    ''' rest; runs only on ResizeEnd here.
    ''' </summary>
    Protected Sub OnLayoutPerformed()
        btnShowUsr.Height = lstOrgUsrLst.ColumnHeadersHeight
        btnOk.Height = btnShowUsr.Height
        ' Grid height is the client height minus the bottom panel, one default top margin and
        ' twice the top padding.
        lstOrgUsrLst.Height = ClientSize.Height - BottomPanel.Height - Me.DefaultMargin.Top - 2 * Me.Padding.Top

        btnShowUsr.AdaptWidthToText()

        Me.lstOrgUsrLst.Columns(0).Width = CInt((0.2 * Me.lstOrgUsrLst.Width))
        Me.lstOrgUsrLst.Columns(1).Width = CInt((0.2 * Me.lstOrgUsrLst.Width))
        Me.lstOrgUsrLst.Columns(2).Width = CInt((0.2 * Me.lstOrgUsrLst.Width))
        Me.lstOrgUsrLst.Columns(3).Width = CInt((0.2 * Me.lstOrgUsrLst.Width))
        lstOrgUsrLst.SetAutoSizeColumn(Me.lstOrgUsrLst.Columns(4).Index)
    End Sub

    Private Sub FormPublishResultSet_ResizeEnd(sender As Object, e As System.EventArgs) Handles Me.ResizeEnd
        OnLayoutPerformed()
    End Sub

    Private Sub FormPublishResultSet_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        _isClosed = True
    End Sub

#End Region


#Region "Publish Result Form Show Methode"

    ''' <summary>
    ''' State is reset and the grid rebuilt before ShowDialog, so the same instance can be shown
    ''' again for another result.
    ''' </summary>
    Public Overloads Sub Show(frmParent As Form, resId As Long, inIsOwner As Boolean)
        _isClosed = False
        Me.resultId = resId
        Me.isOwner = inIsOwner
        InitList()
        Me.ShowDialog(frmParent)
    End Sub

#End Region

#Region "publich Results Manage Functions"

    Private Sub InitList()
        Dim pmsHt As Hashtable = Nothing
        ' pmsHt is filled by the call and maps user id (Long) to the stored permission value.
        Dim usrList As List(Of VelneZa.User.Model) = ServerUserChecker.GetResultPubUser(Me.resultId, VelneZa.User.Login.ActiveUser.Id, pmsHt)
        Me.lstOrgUsrLst.Rows.Clear()
        _visibleUsers.Clear()

        Dim actPms As Long
        ' Server encoding is mapped to local levels: a stored 0 means owner (4), a negative value
        ' means no permission (0), a missing entry means none. For example, stored -1 becomes 0
        ' and stored 2 stays 2.
        If Me.isOwner Then
            actPms = 4
        Else
            If pmsHt(CLng(VelneZa.User.Login.ActiveUser.Id)) Is Nothing Then
                actPms = 0
            Else
                actPms = Convert.ToInt64(pmsHt(CLng(VelneZa.User.Login.ActiveUser.Id)))
                If actPms = 0 Then
                    actPms = 4
                ElseIf actPms < 0 Then
                    actPms = 0
                End If
            End If
        End If

        _actPms = actPms

        Dim pms As Long
        For Each tUsr As VelneZa.User.Model In usrList
            ' The active user gets no row.
            If tUsr.Id <> VelneZa.User.Login.ActiveUser.Id Then
                Dim showEntry As Boolean = True
                ' Users with no entry or a negative entry are left out of the grid and out of
                ' _visibleUsers; only 0 (owner) and positive values get a row.
                If pmsHt(CLng(tUsr.Id)) Is Nothing Then
                    pms = 0
                    showEntry = False
                Else
                    pms = Convert.ToInt64(pmsHt(CLng(tUsr.Id)))
                    If pms = 0 Then
                        pms = 4
                    ElseIf pms < 0 Then
                        pms = 0
                        showEntry = False
                    End If
                End If
                If showEntry Then
                    AddRow(tUsr, pms, actPms)
                    _visibleUsers.Add(tUsr)
                End If
            End If
        Next
    End Sub

    Private Sub AddRow(tUsr As VelneZa.User.Model, pms As Long, actUserPms As Long)
        Dim row(4) As Object

        Dim buildOwner As Boolean = False
        ' An owner row shows the write item and is locked; other levels 0 to 2 select the item at
        ' that index.
        If pms = 4 Then
            buildOwner = True
        End If
        row(0) = tUsr.Name
        row(1) = tUsr.SurName
        row(2) = tUsr.PreName
        row(3) = tUsr.Company
        If buildOwner Then
            row(4) = Me.colPms.Items(2)
        Else
            row(4) = Me.colPms.Items(CInt(pms))
        End If


        ' The user id becomes the row key, which ItemByKey and the change handler's tRow.Key rely
        ' on.
        lstOrgUsrLst.AddRow(tUsr.Id, row)

        Dim tCell As DataGridViewComboBoxCell = CType(lstOrgUsrLst.ItemByKey(CLng(tUsr.Id)).Cells("colPms"), DataGridViewComboBoxCell)
        If buildOwner Then
            tCell.ReadOnly = True
        Else
            ' Only an active user with level 2 (write) or 4 (owner) may edit other users'
            ' permissions.
            If actUserPms < 2 Then
                tCell.ReadOnly = True
            End If
        End If
    End Sub

    Private Sub SetRstPms(rstId As Long, usrId As Long, pms As Long)
        Dim xmlm = New Common.Data.XML.Manager

        ' The drop-down's none (index 0) is sent as -1 because a stored 0 is read back as owner;
        ' InitList then hides that user on the next load.
        If pms = 0 Then : pms = -1 : End If 'null=0 but no permission=-1 --> May produce faults

        xmlm.AddTable("rstpub")
        xmlm.AddNew()
        xmlm.ValNum("rstid") = rstId
        xmlm.ValNum("usrid") = usrId
        xmlm.ValNum("prm") = pms

        Dim iR As Int32 = 0
        Dim strErr As String = ""
        VelneZa.SimpleInterface.ExecuteProcess(VelneZa.ServerObject.[Type].SBORstPublish, xmlm.Source, strErr, iR, False, False)
        ' A non-zero result code turns the server error text into an exception; the value-changed
        ' handler does not catch it.
        If iR <> 0 Then
            Throw New Exception(strErr)
        End If
    End Sub

    Private Sub AddUser(newUserId As Long)
        Dim xmlm = New Common.Data.XML.Manager

        xmlm.AddTable("rstpub")
        xmlm.AddNew()
        ' Tells the server that the active user has added the target user to their known users.
        xmlm.ValNum("srcusrid") = CLng(VelneZa.User.Login.ActiveUser.Id)
        xmlm.ValNum("tarusrid") = newUserId

        Dim iR As Int32 = 0
        Dim strErr As String = ""
        VelneZa.SimpleInterface.ExecuteProcess(VelneZa.ServerObject.[Type].SBORstPublishAddUsr, xmlm.Source, strErr, iR, False, False)
        If iR <> 0 Then
            Throw New Exception(strErr)
        End If
    End Sub

#End Region

#Region "Grid Event Handlers"

    Private Sub lstOrgUsrLst_CurrentCellDirtyStateChanged(sender As Object, e As System.EventArgs) Handles lstOrgUsrLst.CurrentCellDirtyStateChanged
        If lstOrgUsrLst.IsCurrentCellDirty Then
            ' Committing right away makes CellValueChanged fire as soon as a drop-down item is
            ' picked, not only when the cell loses focus.
            lstOrgUsrLst.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub


    Private Sub lstOrgUsrLst_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles lstOrgUsrLst.CellValueChanged

        If e.ColumnIndex = colPms.Index And e.RowIndex > -1 Then
            Dim tRow As DataGridViewRowExt = CType(lstOrgUsrLst.Rows(e.RowIndex), DataGridViewRowExt)
            Dim val As Object = lstOrgUsrLst.Rows(e.RowIndex).Cells(e.ColumnIndex).Value

            Dim tCombo As DataGridViewComboBoxCell = CType(lstOrgUsrLst.Rows(e.RowIndex).Cells("colPms"), DataGridViewComboBoxCell)
            val = tCombo.Value

            Dim index As Integer
            ' The chosen text is turned back into its item index; if no item matches, index stays
            ' 0 and the change is sent as no permission.
            For i As Integer = 0 To tCombo.Items.Count - 1
                If tCombo.Items(i).ToString() = val.ToString() Then
                    index = i : Exit For
                End If
            Next

            ' Example: picking read gives index 1, so prm 1 is stored for the user in this row.
            Me.SetRstPms(resultId, CInt(tRow.Key), index)
        End If
    End Sub

    Private Sub lstOrgUsrLst_KeyDown(sender As Object, e As KeyEventArgs) Handles lstOrgUsrLst.KeyDown
        If e.KeyCode = Keys.Escape Then
            lstOrgUsrLst.CancelEdit()
        End If
    End Sub

#End Region


#Region "Add User List Form"
    Private Function IsKnownUser(ByVal AllKnownUsers As List(Of VelneZa.User.Model), ByVal InUser As VelneZa.User.Model) As Boolean
        Dim bReturn As Boolean = False
        For Each tK As VelneZa.User.Model In AllKnownUsers
            ' A match needs both the same Name and the same Id.
            If tK.Name = InUser.Name And tK.Id = InUser.Id Then
                bReturn = True
                Exit For
            End If
        Next
        Return bReturn
    End Function
    Private Sub btnShowUsr_Click(sender As Object, e As EventArgs) Handles btnShowUsr.Click
        Try
            Dim frmR As New FormPublishResearch
            Dim users As List(Of VelneZa.User.Model) = ServerUserChecker.GetUsersFromNetworkInfo()

            Dim frmUsr As New FormUserList()
            ' New rows come from _visibleUsers as it stands after the dialog returns true.
            If frmUsr.ShowUserForm(users, Me._visibleUsers) Then
                For Each tUsr As VelneZa.User.Model In Me._visibleUsers
                    If tUsr.Id <> VelneZa.User.Login.ActiveUser.Id Then
                        Dim bContains As Boolean = False
                        For Each row As DataGridViewRow In lstOrgUsrLst.Rows
                            ' Existing rows are matched by the first column, which holds Name, not
                            ' by id.
                            If row.Cells(0).Value.ToString = tUsr.Name Then
                                bContains = True
                                Exit For
                            End If
                        Next
                        If Not bContains Then
                            ' Added users start at none (pms 0) and are editable only if the
                            ' active user has write or owner level; nothing is sent to the server
                            ' until the drop-down is changed.
                            AddRow(tUsr, 0, _actPms)
                            ' Users missing from the network list are appended to it and
                            ' registered on the server.
                            If Not (IsKnownUser(users, tUsr)) Then
                                users.Add(tUsr)
                                'sehr suspekt! schaut es evtl. andere komponenten anders an?
                                AddUser(tUsr.Id)
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

#End Region

#Region "ButtonOK"
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Try
            _isClosed = True
            ' Hiding instead of closing keeps the instance and its grid so it can be shown again.
            Me.Hide()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region


End Class
