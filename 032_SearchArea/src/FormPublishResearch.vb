' Shows, as a modal dialog, the users a research is shared with, and lets the current user change
' each one's permission. Show resets the grid and calls InitList, which loads the permission XML
' for the search id, resolves the usernames to user models and adds one row per other user.
' Changing a permission combo commits the edit at once, and CellValueChanged turns the chosen text
' back into a number and sends it through SetSearchPms. The select-user button adds newly chosen
' users as rows with permission 0, without calling the server.
Imports System.ComponentModel
Imports VelneZa.User

Public Class FormPublishResearch
    ''' <summary>
    ''' Set by Show; InitList filters the server rows by it, and every permission change is sent
    ''' with it.
    ''' </summary>
    Private actSrchId As Integer = 0
    ''' <summary>
    ''' Permission of the current user; any value below eWrite (2) makes every permission combo
    ''' read-only in AddRow.
    ''' </summary>
    Private _actUsrPms As Integer = 0
    Private _isClosed As Boolean = False

    ''' <summary>
    ''' Users that got a row in InitList; passed to the user selection dialog and read again after
    ''' it returns.
    ''' </summary>
    Private _visibleUsers As List(Of Model) = New List(Of Model)


    'Permissionnumbers
    Private Enum EUserRight
        ''' <summary>
        ''' These values are also the indices of the colPms items added in the constructor, and the
        ''' numbers sent to the server.
        ''' </summary>
        eNone = 0
        eRead = 1
        eWrite = 2
    End Enum

    Private Function GetRightAsString(ByVal right As EUserRight) As String
        Dim retVal As String = ""

        ' An out-of-range value such as 4 returns an empty string instead of indexing the combo
        ' items.
        If right >= EUserRight.eNone And right <= EUserRight.eWrite Then
            retVal = Me.colPms.Items(right).ToString
        End If

        Return retVal
    End Function

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

        lstOrgUsrLst.EditMode = DataGridViewEditMode.EditOnEnter

        ' The order must match EUserRight, because AddRow and CellValueChanged convert between
        ' permission numbers and items by position.
        colPms.Items.AddRange("<none>", "read", "write")

        colUsrNme.ReadOnly = True
        colName.ReadOnly = True
        colPreNme.ReadOnly = True
        colCmp.ReadOnly = True
        colPms.ReadOnly = False
        colPms.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
        colOwner.ReadOnly = True
    End Sub

    Private Sub FormPublishSearch_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        _isClosed = True
    End Sub

    Private Sub Translate()
        Text = LngSelect.My.Resources.strings.publishResearch
        btnShowUsr.Text = LngSelect.My.Resources.strings.selectUser
        btnOk.Text = LngSelect.My.Resources.strings.ok

        colUsrNme.HeaderText = LngSelect.My.Resources.strings.username
        colName.HeaderText = LngSelect.My.Resources.strings.name
        colPreNme.HeaderText = LngSelect.My.Resources.strings.firstName
        colCmp.HeaderText = LngSelect.My.Resources.strings.company
        colPms.HeaderText = LngSelect.My.Resources.strings.permissions
        colOwner.HeaderText = LngSelect.My.Resources.strings.owner
    End Sub

    Protected Sub OnLayoutPerformed()
        BottomPanel.Height = lstOrgUsrLst.ColumnHeadersHeight
        ' The grid takes the client height left over after the bottom panel and the top margin.
        lstOrgUsrLst.Height = ClientSize.Height - BottomPanel.Height - Me.DefaultMargin.Top
        btnShowUsr.AdaptWidthToText()

        ' Columns 0 to 4 take 25, 20, 20, 10 and 15 percent (90 in all), and column 5 auto-sizes
        ' into the rest; at 800 pixels that is 200, 160, 160, 80 and 120.
        lstOrgUsrLst.Columns(0).Width = CInt((25 / 100) * lstOrgUsrLst.Width)
        lstOrgUsrLst.Columns(1).Width = CInt((20 / 100) * lstOrgUsrLst.Width)
        lstOrgUsrLst.Columns(2).Width = CInt((20 / 100) * lstOrgUsrLst.Width)
        lstOrgUsrLst.Columns(3).Width = CInt((10 / 100) * lstOrgUsrLst.Width)
        lstOrgUsrLst.Columns(4).Width = CInt((15 / 100) * lstOrgUsrLst.Width)

        lstOrgUsrLst.SetAutoSizeColumn(lstOrgUsrLst.Columns(5).Index)
    End Sub

    Private Sub FormPublishResearch_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        OnLayoutPerformed()
    End Sub

    Private Sub FormPublishSearch_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Icon = Icon.FromHandle(My.Resources.disk.GetHicon)

        Translate()
        OnLayoutPerformed()
    End Sub

    ''' <summary>
    ''' Clearing rows and _visibleUsers before loading keeps a reopened dialog from stacking rows;
    ''' the call blocks until the dialog is hidden or closed.
    ''' </summary>
    Public Sub Show(frmParent As Form, inSrchId As Integer, inActUsrPms As Integer)
        _isClosed = False
        actSrchId = inSrchId
        _actUsrPms = inActUsrPms
        lstOrgUsrLst.Rows.Clear()
        _visibleUsers.Clear()
        InitList(inSrchId)

        MyBase.ShowDialog(frmParent)
    End Sub

    Private Sub InitList(inSrchId As Long)
        Dim dic As New Dictionary(Of Integer, Integer)
        Dim orgUsrPms() As String = New String() {}

        Dim xmlRes As String = ""
        Dim xmlMng As Common.Data.XML.Manager
        Dim uLst As List(Of VelneZa.User.Model)

        Try

            ' The result XML comes back through xmlRes; a false return leaves the list empty.
            If VelneZa.GlobalSearch.GlobalSearch_Itf.Instance.GetUserPms6(inSrchId, xmlRes) Then
                xmlMng = New Common.Data.XML.Manager(xmlRes)

                If xmlMng.IsValid AndAlso xmlMng.SetTable("usrPms") Then
                    While xmlMng.Next()
                        ' Only rows whose idx equals the open search are kept; a second row for
                        ' the same usrid makes dic.Add throw, which the Catch below reports.
                        If (xmlMng.ValNum("idx") = actSrchId) Then
                            ' Grows the array by one element per matching row.
                            ReDim Preserve orgUsrPms(orgUsrPms.Length)
                            orgUsrPms(orgUsrPms.Length - 1) = xmlMng.ValStr("usrnme")

                            'Referenzpermission abbilden
                            dic.Add(xmlMng.ValInt("usrid"), xmlMng.ValInt("pms"))
                        End If
                    End While
                End If

                If (orgUsrPms.Length > 0) Then
                    ' dic is then looked up by model Id, so a model whose Id has no usrid entry
                    ' throws KeyNotFoundException into the Catch.
                    uLst = Array.ConvertAll(ServerUserChecker.GetExistingUsers(orgUsrPms), AddressOf ServerUserChecker.ToModel).ToList()
                    For Each tUsr As VelneZa.User.Model In uLst
                        ' Skips the active user and users with permission 0 or less; OrElse keeps
                        ' the active user's Id from being looked up in dic.
                        If tUsr.Id = VelneZa.User.Login.ActiveUser.Id OrElse dic(tUsr.Id) <= 0 Then
                            Continue For
                        End If

                        AddRow(tUsr, dic(tUsr.Id))
                        _visibleUsers.Add(tUsr)
                    Next
                End If
            End If
        Catch ex As Exception
            ' Rows added before the failure stay in the grid.
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub AddRow(tUsr As VelneZa.User.Model, pms As Long)
        Dim ownPms As Boolean = False

        ' A value of 4 marks the owner: it is shown as write with the owner flag set and a locked
        ' combo. Any other value is used directly as a combo index, so only 0 to 2 are valid.
        If (pms = 4) Then
            ownPms = True
        End If

        Dim row As Object() = New Object(5) {}
        row(0) = tUsr.Name
        row(1) = tUsr.SurName
        row(2) = tUsr.PreName
        row(3) = tUsr.Company
        If (ownPms) Then
            row(4) = colPms.Items(EUserRight.eWrite)
            row(5) = True
        Else
            row(4) = colPms.Items(CInt(pms))
            row(5) = False
        End If

        ' The row is keyed by user Id; ItemByKey below and row.Key in CellValueChanged use this
        ' key to find the user.
        lstOrgUsrLst.AddRow(tUsr.Id, row)
        Dim cboCell As DataGridViewComboBoxCell = CType(CType(lstOrgUsrLst.ItemByKey(tUsr.Id), DataGridViewRow).Cells("colPms"), DataGridViewComboBoxCell)
        'Einsetzen, dass die User, die die Recherche nicht verändern key Choice haben
        If (ownPms) Then
            cboCell.ReadOnly = True
        ElseIf (_actUsrPms < EUserRight.eWrite) Then
            ' Users without write permission can see the permissions but not change them.
            cboCell.ReadOnly = True
        End If
    End Sub

    Private Sub lstOrgUsrLst_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles lstOrgUsrLst.CurrentCellDirtyStateChanged
        ' A combo cell otherwise commits only when it loses focus; committing here raises
        ' CellValueChanged as soon as an item is chosen.
        If lstOrgUsrLst.IsCurrentCellDirty Then
            lstOrgUsrLst.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Private Sub lstOrgUsrLst_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles lstOrgUsrLst.CellValueChanged
        ' Row index -1 is the header, so header changes are ignored.
        If e.ColumnIndex = colPms.Index And e.RowIndex > -1 Then
            Dim row As RentaRia.DataGridViewRowExt = CType(lstOrgUsrLst.Rows(e.RowIndex), RentaRia.DataGridViewRowExt)
            Dim cellVal As Object = (lstOrgUsrLst.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)

            'Begin - New Code for detecting ComboBoxChanges
            Dim cboBoxCell As System.Windows.Forms.DataGridViewComboBoxCell = CType(lstOrgUsrLst.Rows(e.RowIndex).Cells("colPms"), DataGridViewComboBoxCell)
            Dim cboBoxItem As String
            Dim permsToSet As Integer
            cellVal = cboBoxCell.Value
            ' Finds the position of the selected text, so "read" gives 1; with no match permsToSet
            ' stays 0.
            For Itm As Integer = 0 To cboBoxCell.Items.Count - 1
                cboBoxItem = cboBoxCell.Items(Itm).ToString
                If (cboBoxItem = cellVal.ToString) Then
                    permsToSet = Itm
                    Exit For
                End If
            Next
            'End - New Code
            SetSearchPms(actSrchId, CInt(row.Key), permsToSet)
        End If
    End Sub

    ''' <summary>
    ''' Builds a one-row usrPms table and sends it at once, so each combo change is a separate
    ''' server call.
    ''' </summary>
    Private Sub SetSearchPms(srchId As Integer, usrId As Integer, pms As Integer)
        Dim xmlMng As New Common.Data.XML.Manager
        xmlMng.AddTable("usrPms")

        xmlMng.AddNew()
        xmlMng.ValNum("usrId") = usrId
        xmlMng.ValNum("pms") = pms
        xmlMng.ValNum("idx") = srchId
        VelneZa.GlobalSearch.GlobalSearch_Itf.Instance.SetUsrPms6(xmlMng.Source)
    End Sub

    Private Sub btnShowUsr_Click(sender As Object, e As EventArgs) Handles btnShowUsr.Click
        Dim dlg As New FormUserList
        Dim users As List(Of Model) = ServerUserChecker.GetUsersFromNetworkInfo()

        Try
            ' Runs only when the selection dialog returns True.
            If (dlg.ShowUserForm(users, _visibleUsers)) Then
                For Each usr As Model In _visibleUsers
                    If (usr.Id = VelneZa.User.Login.ActiveUser.Id) Then
                        Continue For
                    End If
                    Dim bFound As Boolean = False
                    For Each row As DataGridViewRow In lstOrgUsrLst.Rows
                        ' Users already in the grid are matched by the username in column 0 and
                        ' are not added again.
                        If row.Cells(0).Value.ToString = usr.Name Then
                            bFound = True
                            Exit For
                        End If
                    Next

                    If Not bFound Then
                        AddRow(usr, 0)
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Try
            _isClosed = True
            ' Hiding rather than closing ends ShowDialog but keeps the instance, so Show can open
            ' it again.
            Me.Hide()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
