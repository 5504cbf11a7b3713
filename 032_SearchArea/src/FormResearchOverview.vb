' Implements a modal dialog for choosing a saved search to open or execute, or for naming a search
' to save, over the shared list in MeGlob.Glob.SearchList. Init must run before the form is shown:
' it sets the open/save mode and the context, lays out the panels, refreshes the shared list and
' selects a location. A location change fills the grid through FillList. Selecting a row goes
' through RowSelect and SearchSelect, which store meSelSearch, copy its name to txtName and enable
' buttons by permission. OK, Execute or a double-click runs OpenOrExecuteSearch, which validates
' through FromSearchList, raises OpenOrExecuteSelectedSearch in open mode and hides the form, so
' the ShowDialog overloads return isOK.
Imports IxsaLix.Types.Search
Imports System.Threading
Imports Common
Imports ActionItems
Imports INavOptions
Imports System.ComponentModel
Imports RentaRia

Public Class FormResearchOverview

    ''' <summary>
    ''' Raised only in open mode, after FromSearchList has accepted meSelSearch; eSelectMode tells
    ''' the handler whether the OK or the Execute path was taken.
    ''' </summary>
    Public Event OpenOrExecuteSelectedSearch(ByVal sObj As IxsaLix.Types.Search.Object, eSelectMode As SearchSelectType)
    ''' <summary>
    ''' Result of the last OK or Execute. FromSearchList sets it and the ShowDialog overloads return
    ''' it. VisibleChanged clears it each time the form becomes visible.
    ''' </summary>
    Public isOK As Boolean = False
    ''' <summary>
    ''' Set only when the user agrees to overwrite a search of the same name in save mode.
    ''' VisibleChanged does not clear it, so it keeps its value across showings.
    ''' </summary>
    Public replaceSelection As Boolean = False
    ''' <summary>
    ''' Name put into txtName on Load. Rows whose name cell equals it are preselected.
    ''' </summary>
    Public defaultSelSearchName As String = ""

    ''' <summary>
    ''' Chooses the dialog's role. Open makes txtName read-only and leads FromSearchList to accept
    ''' the selected search. Save lets the user type a name and leads FromSearchList to build a new
    ''' search object.
    ''' </summary>
    Public Enum EShowType
        open = 1
        save
    End Enum

    Public Enum SearchSelectType
        Open = 1
        Execute
    End Enum
    ''' <summary>
    ''' eDownloadArea turns on the location row and the Execute button in Init. eSearchArea leaves
    ''' both as the designer set them.
    ''' </summary>
    Public Enum EContextType
        eSearchArea = 1
        eDownloadArea
    End Enum

    'Das Ergebnis der Operationen
    Private meSelSearch As IxsaLix.Types.Search.Object = Nothing
    Private m_eShowType As EShowType
    ''' <summary>
    ''' Location whose searches the grid shows, and the location a saved search is given. FillList
    ''' sets it, and Init sets it to server in open mode.
    ''' </summary>
    Private _actSelLocation As IxsaLix.Types.Search.Location
    ''' <summary>
    ''' Read by OnLayoutPerformed to show or collapse TopPanel. In this form it is only ever set to
    ''' True, by the download context.
    ''' </summary>
    Private m_bShowLocation As Boolean
    Private m_eContextType As EContextType

    Public Sub New()
        Try
            ' Visual styles are enabled before InitializeComponent, so the controls are created
            ' with them. An exception here or in Translate is shown in a message box rather than
            ' stopping construction.
            Application.EnableVisualStyles()
            Me.InitializeComponent()
            translate()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub FormResearchOverview_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Escape hides the form just as Cancel does, leaving isOK as it was.
        If e.KeyData = Keys.Escape Then
            OnClose()
            Return
        End If
    End Sub
    Private Sub FormOpenSaveSearch_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' These three columns are made visible so that OnLayoutPerformed finds the seven visible
        ' columns its width split needs.
        lModUsr.Visible = True
        colPms.Visible = True
        colOwner.Visible = True

        ctrlSearchList.ClearSelection()

        ' select txtName
        txtName.Text = defaultSelSearchName
        If defaultSelSearchName <> "" Then

            For Each row As DataGridViewRow In ctrlSearchList.Rows
                ' Cell 1 holds the search name, as filled by FillList. If several rows carry the
                ' same name, all of them end up selected.
                If row.Cells(1).Value.ToString = defaultSelSearchName Then
                    row.Selected = True
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Sets the button captions and column headers from the LngSelect resource strings. Init calls
    ''' it again, so the captions follow the current language each time the dialog is prepared.
    ''' </summary>
    Public Sub Translate()
        btnRemove.Text = LngSelect.My.Resources.strings.remove
        btnRename.Text = LngSelect.My.Resources.strings.rename
        btnPublish.Text = LngSelect.My.Resources.strings.publish
        btnExecute.Text = LngSelect.My.Resources.strings.execute
        btnOk.Text = LngSelect.My.Resources.strings.ok
        btnCancel.Text = LngSelect.My.Resources.strings.cancel
        colCrTme.HeaderText = LngSelect.My.Resources.strings.creationTime
        colLMod.HeaderText = LngSelect.My.Resources.strings.lastModified
        lModUsr.HeaderText = LngSelect.My.Resources.strings.lastModifiedUser
        colOwner.HeaderText = LngSelect.My.Resources.strings.owner
        colPms.HeaderText = LngSelect.My.Resources.strings.permissions
        lblLoc.Text = LngSelect.My.Resources.strings.location & ":"
    End Sub
    Public ReadOnly Property ShowType As EShowType
        Get
            Return m_eShowType
        End Get
    End Property
    ''' <summary>
    ''' Re-runs the whole Init with the stored mode and context and the fixed location value 3. This
    ''' refreshes the shared list and refills the grid.
    ''' </summary>
    Public Sub UpdateList()
        Me.Init(m_eShowType, 3, m_eContextType)
    End Sub
    Protected Sub OnLayoutPerformed()
        ' The split applies only when exactly seven columns are visible. With a client width of
        ' 800, columns 0 to 5 get 40, 200, 160, 160, 80 and 80 pixels, which is 90 percent, and
        ' colPms takes the rest.
        If ctrlSearchList.Columns.GetColumnCount(DataGridViewElementStates.Visible) = 7 Then
            ctrlSearchList.Columns(0).Width = 0.05 * Me.ClientSize.Width
            ctrlSearchList.Columns(1).Width = 0.25 * Me.ClientSize.Width
            ctrlSearchList.Columns(2).Width = 0.2 * Me.ClientSize.Width
            ctrlSearchList.Columns(3).Width = 0.2 * Me.ClientSize.Width
            ctrlSearchList.Columns(4).Width = 0.1 * Me.ClientSize.Width
            ctrlSearchList.Columns(5).Width = 0.1 * Me.ClientSize.Width
            ' autosize only colPms because autosize references only to visible columns
            ctrlSearchList.SetAutoSizeColumn(ctrlSearchList.Columns("colPms").Index)
        End If

        ' The bottom panel is made as tall as a column header plus the top margin twice, so it
        ' fits one header-high row of buttons.
        Dim iHdrHigt As Integer = ctrlSearchList.ColumnHeadersHeight + 2 * Me.DefaultMargin.Top

        ' When the location row is hidden, its height is set to 0 as well, so the middle panel
        ' below takes the space.
        TopPanel.Visible = m_bShowLocation
        If m_bShowLocation = False Then
            TopPanel.Height = 0
        Else
            TopPanel.Height = ctrlLocBox.Height
        End If
        ctrlLocBox.Width = (Me.ClientSize.Width - lblLoc.Width) - 3 * DefaultMargin.Left

        ' Centres the label text against the combo box. With a box height of 24 and a label height
        ' of 16, dyDelta is 4, and the taller label is padded 4 pixels from the top.
        Dim dyDelta As Integer = CInt((ctrlLocBox.Height - lblLoc.Height) / 2)
        lblLoc.Height = ctrlLocBox.Height
        lblLoc.Padding = New Padding(0, dyDelta, 0, 0)

        BottomPanel.Height = iHdrHigt

        ' The middle panel fills what remains between the top and bottom panels. The grid leaves
        ' room below it for txtName.
        MiddlePanel.Height = Me.ClientSize.Height - TopPanel.Height - BottomPanel.Height
        ctrlSearchList.Height = MiddlePanel.Height - txtName.Height
    End Sub
    ''' <summary>
    ''' Prepares the dialog before each showing: sets the mode and context, re-lays out the form,
    ''' refreshes the shared search list, rebuilds the location box and sets the title and icon.
    ''' Selecting selLocation in the box is the step that fills the grid.
    ''' </summary>
    Public Sub Init(ByVal iType As EShowType, selLocation As IxsaLix.Types.Search.Location, contextType As EContextType)

        Me.Translate()
        m_eShowType = iType
        m_eContextType = contextType

        ' alle items aus dem LocBox holen
        ctrlLocBox.Items.Clear()

        OnLayoutPerformed()
        MeGlob.Glob.SearchList.Refresh()

        If img.Images.Count > 0 Then
            ' Image index 1 is the same image FillList uses for global searches. AddLocBoxItem
            ' also sets this image on lblLoc.
            AddLocBoxItem("Global", IxsaLix.Types.Search.Location.global, img.Images.Item(1))
        End If

        If m_eContextType = EContextType.eDownloadArea Then
            m_bShowLocation = True
            btnExecute.Visible = True
        End If
        If m_eShowType = EShowType.open Then
            _actSelLocation = IxsaLix.Types.Search.Location.server
        End If

        ' The grid is filled through ctrlLocBox_ItemSelected when this changes the box's selected
        ' index. _actSelLocation then follows the chosen location.
        ctrlLocBox.SelectedKey = selLocation

        If m_eShowType = EShowType.open Then
            txtName.ReadOnly = True
            Me.Text = LngSelect.My.Resources.strings.openSearch
            Me.Icon = System.Drawing.Icon.FromHandle(My.Resources.folder_horizontal_open.GetHicon())
        ElseIf m_eShowType = EShowType.save Then
            txtName.ReadOnly = False
            Me.Text = LngSelect.My.Resources.strings.saveSearch
            Me.Icon = System.Drawing.Icon.FromHandle(My.Resources.disk.GetHicon())
        End If

    End Sub
    ''' <summary>
    ''' Wraps the text and key in a ComboBoxItem. The key is what ctrlLocBox_ItemSelected later
    ''' passes to FillList. The label image is overwritten on each call, so it shows the image of
    ''' the last item added.
    ''' </summary>
    Private Sub AddLocBoxItem(ByVal itemText As String, ByVal itemKey As Long,
                                          ByVal itemImage As Image)
        Dim uitem As New ComboBoxItem(itemText, itemKey)
        ctrlLocBox.Items.Add(uitem)
        lblLoc.Image = itemImage
    End Sub
    ''' <summary>
    ''' An exception from validation or from the event handler is shown to the user instead of
    ''' escaping the click.
    ''' </summary>
    Private Sub btnExecute_Click(sender As Object, e As EventArgs) Handles btnExecute.Click
        Try
            OpenOrExecuteSearch(SearchSelectType.Execute)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Try
            OpenOrExecuteSearch(SearchSelectType.Open)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    Private Sub ctrlLocBox_ItemSelected(ByVal sender As System.Object,
                                        ByVal e As System.EventArgs) _
                                        Handles ctrlLocBox.SelectedIndexChanged
        ' Keys of 0 or below leave the grid as it is.
        Dim type = CType(ctrlLocBox.SelectedItem, ComboBoxItem).m_Key
        If type > 0 Then FillList(type)
    End Sub
    ''' <summary>
    ''' Rebuilds the grid for one location. It rejects unknown locations with an exception, records
    ''' the location in _actSelLocation, and for every location but quickSearches adds one row per
    ''' matching search. It then sorts by name and starts the delayed reselection.
    ''' </summary>
    Private Sub FillList(ByVal type As Integer)
        ' A single seven-cell array is reused for every row: icon, name, creation time, last
        ' change, last changing user, owner and permissions.
        Dim itemArr(6) As Object
        ctrlSearchList.Rows.Clear()

        If type = IxsaLix.Types.Search.Location.pc Or type = IxsaLix.Types.Search.Location.server Or type = IxsaLix.Types.Search.Location.global Or type = IxsaLix.Types.Search.Location.quickSearches Then
            _actSelLocation = type
        Else
            Throw New Exception("Error in function FillList: Invalid search.location")
        End If

        If type <> IxsaLix.Types.Search.Location.quickSearches Then
            ctrlSearchList.Visible = True
            For Each searchObj As IxsaLix.Types.Search.Object In MeGlob.Glob.SearchList.Values

                If searchObj.type = IxsaLix.Types.Search.Location.pc Or searchObj.type = IxsaLix.Types.Search.Location.server Then
                    itemArr(0) = img.Images.Item(0)
                ElseIf searchObj.type = IxsaLix.Types.Search.Location.global Then
                    itemArr(0) = img.Images.Item(1)
                End If

                itemArr(1) = searchObj.name
                ' Times use a sortable fixed pattern, for example 2020-01-31 14:05:09, so that
                ' sorting on the text follows time order.
                itemArr(2) = searchObj.crTme.ToString("yyyy-MM-dd HH:mm:ss")
                itemArr(3) = searchObj.lModTme.ToString("yyyy-MM-dd HH:mm:ss")
                itemArr(4) = searchObj.lModUsrName
                itemArr(5) = searchObj.ownerName
                ' The permission text is computed for the logged-in user, so the column can differ
                ' from user to user.
                itemArr(6) = searchObj.StrPms(VelneZa.User.Login.ActiveUser.Id)
                If type = IxsaLix.Types.Search.Location.pc Or type = IxsaLix.Types.Search.Location.server Or type = IxsaLix.Types.Search.Location.global Then
                    ' Only searches whose own type equals the chosen location get a row. The
                    ' search id becomes the row key used by RowSelect, btnRemove_Click and
                    ' btnRename_Click.
                    If searchObj.type = type Then
                        ctrlSearchList.AddRow(searchObj.id, itemArr)
                    End If
                Else
                    If (type = IxsaLix.Types.Search.Location.all) Then
                        If (searchObj.type = IxsaLix.Types.Search.Location.server Or searchObj.type = IxsaLix.Types.Search.Location.global) Then
                            Me.ctrlSearchList.AddRow(searchObj.id, itemArr)
                        End If
                    End If
                End If
            Next
        End If

        ctrlSearchList.Sort(Me.colNme, System.ComponentModel.ListSortDirection.Ascending)

        ' Reselection runs delayed on a worker thread, after this handler has returned.
        SelectActRow(True)
    End Sub

    ''' <summary>
    ''' In open mode an accepted search is raised to the listener. In save mode the caller reads
    ''' SelectedSearch and replaceSelection after ShowDialog returns. For quickSearches no
    ''' validation runs, so isOK keeps its earlier value.
    ''' </summary>
    Private Sub OpenOrExecuteSearch(eSelectMode As SearchSelectType)
        If _actSelLocation <> IxsaLix.Types.Search.Location.quickSearches Then
            FromSearchList()
        End If
        If isOK = True Then
            If m_eShowType = EShowType.open Then
                RaiseEvent OpenOrExecuteSelectedSearch(meSelSearch, eSelectMode)
            ElseIf m_eShowType = EShowType.save Then

            End If
        End If
        ' The form is hidden in every case. Hiding a modal form ends ShowDialog, whose overloads
        ' then return isOK.
        Me.Hide()
    End Sub
    ' von Liste zu einem Searchobjekt
    Private Sub FromSearchList()
        Dim index As Integer = 0

        If m_eShowType = EShowType.open Then
            If meSelSearch IsNot Nothing Then
                SearchIO.SetSearchObjectValid(meSelSearch)
                isOK = True
            End If
        ElseIf m_eShowType = EShowType.save Then
            isOK = True
            ' // neue suche
            If txtName.Text.Trim.Length = 0 Then
                isOK = False
                Return
            End If

            ' You cant change an existing global search, because other users could use it.
            If meSelSearch IsNot Nothing AndAlso
                meSelSearch.Pms < 2 AndAlso
                meSelSearch.type = IxsaLix.Types.Search.Location.global AndAlso
                txtName.Text = meSelSearch.name Then
                MessageBox.Show(LngSelect.My.Resources.strings.noPermission, My.Application.Info.AssemblyName,
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                isOK = False
                Return
            End If

            ' The selected object is replaced by a fresh one. From here on, selecting in the list
            ' no longer decides the result unless the name is found below.
            meSelSearch = New IxsaLix.Types.Search.Object()
            meSelSearch.name = txtName.Text.Trim
            If MeGlob.Glob.SearchList.IsNameInList(meSelSearch.name, _actSelLocation, index) Then
                '     // Selektierter Serversearch oder Namensgleicher eigener Server Search 
                '	//   -> der wird überschrieben?
                If MessageBox.Show(LngSelect.My.Resources.strings.nameAlreadyExistsWantToReplace,
                            (LngSelect.My.Resources.strings.nameAlreadyExists),
                            MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                            MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                    ' user wants to overwrite selected search
                    isOK = True
                    replaceSelection = True
                    ' index is read back after IsNameInList and used as the key of the existing
                    ' search. The overwrite therefore goes to that object and not to the fresh
                    ' one.
                    Me.meSelSearch = MeGlob.Glob.SearchList(index)
                Else
                    isOK = False
                End If
            End If
            ' The type is set even when isOK is False. When the user agreed to overwrite, the
            ' reused search is moved to the current location.
            meSelSearch.type = _actSelLocation
        End If
    End Sub
    ReadOnly Property SelectedSearch As IxsaLix.Types.Search.Object
        Get
            Return Me.meSelSearch
        End Get
    End Property

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        OnClose()
    End Sub

    Private Sub OnClose()
        Me.Hide()
    End Sub

    ''' <summary>
    ''' The user's close is cancelled so the form can be shown again with its list intact; an
    ''' owner's close or the application's exit goes on.
    ''' </summary>
    Private Sub FormResearchOverview_Closing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        e.Cancel = (e.CloseReason = CloseReason.UserClosing)
        ' Hiding also ends a modal ShowDialog, so the user's close behaves like Cancel and leaves
        ' isOK unchanged.
        OnClose()
    End Sub

    ''' <summary>
    ''' Deletes the first selected search after confirmation. If SearchIO.GetSearchInfo lists
    ''' entries that depend on it, those entries are shown in an OK/Cancel warning. Otherwise a
    ''' plain Yes/No question is asked.
    ''' </summary>
    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        If (_actSelLocation <> IxsaLix.Types.Search.Location.quickSearches) Then
            If (ctrlSearchList.SelectedRows.Count > 0) Then
                Dim iKey As Long = CType(Me.ctrlSearchList.SelectedRows(0), DataGridViewRowExt).Key
                Dim sObj As IxsaLix.Types.Search.Object = MeGlob.Glob.SearchList(iKey)

                Dim lProfles As List(Of String) = SearchIO.GetSearchInfo(iKey)
                If lProfles.Count > 0 Then
                    Dim msg As New Text.StringBuilder
                    msg.Append(LngSelect.My.Resources.strings.searchIsUsedForMonitoringOrInOtherSearches)
                    msg.AppendLine("")
                    msg.AppendLine("")
                    For Each profid As String In lProfles
                        msg.AppendLine(profid)
                    Next
                    msg.AppendLine("")
                    msg.AppendLine("")
                    msg.Append(LngSelect.My.Resources.strings.deletingThisSearchMayCauseErrorsInMonitoringOrModifyOtherSavedSearches)
                    If MsgBox(msg.ToString, MsgBoxStyle.OkCancel, "Delete search") = MsgBoxResult.Cancel Then Return
                Else
                    If MessageBox.Show("Do you really want to remove '" & sObj.name & "'",
                             My.Application.Info.AssemblyName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub
                End If


                If (sObj IsNot Nothing) Then
                    ' The search is taken out of every tree segment before SearchIO.Remove runs.
                    ' The grid row is removed only when Remove reports success.
                    MeGlob.Glob.ServerTreeList.RemoveSearchFromAllSegments(iKey)
                    If SearchIO.Remove(sObj) Then ctrlSearchList.Rows.Remove(ctrlSearchList.ItemByKey(iKey))
                End If

            End If
        End If
    End Sub

    Private Sub ctrlSearchList_SelectionChanged(sender As Object, e As EventArgs) Handles ctrlSearchList.SelectionChanged
        If (ctrlSearchList.SelectedRows.Count > 0) Then
            Dim iRow As DataGridViewRowExt = TryCast(ctrlSearchList.SelectedRows(0), DataGridViewRowExt)
            RowSelect(iRow)
        Else
            ' With no selected row, the result and the name box are cleared and the edit buttons
            ' disabled. In save mode this also empties a typed name.
            SearchSelect(Nothing)
        End If
    End Sub

    Private Sub SelectActRow(delayed As Boolean)
        If delayed Then
            ' The worker waits 300 ms and then hands the selection back to the UI thread.
            Dim thd As New Thread(AddressOf Me.THREAD_SelectActRow)
            thd.Start()
        Else
            SelectActRow()
        End If
    End Sub

    Private Sub THREAD_SelectActRow()
        Try
            Thread.Sleep(300)

            If Me.ctrlSearchList.InvokeRequired Then
                ' Grid access has to run on the thread that created the control, so the worker
                ' marshals the call through Invoke.
                Me.ctrlSearchList.Invoke(New MethodInvoker(AddressOf SelectActRow))
            Else
                SelectActRow()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' One selected row becomes the current search. Several selected rows are reduced to the first
    ''' row of the grid. With none selected, nothing changes and meSelSearch keeps its value.
    ''' </summary>
    Private Sub SelectActRow()
        If _actSelLocation <> IxsaLix.Types.Search.Location.quickSearches Then
            If (ctrlSearchList.SelectedRows.Count > 0) Then
                If (ctrlSearchList.SelectedRows.Count = 1) Then
                    Dim iRow As DataGridViewRowExt = TryCast(ctrlSearchList.SelectedRows(0), DataGridViewRowExt)
                    RowSelect(iRow)
                Else
                    ctrlSearchList.ClearSelection()
                    ctrlSearchList.ItemByIndex(0).Selected = True ' idx der letzten row ist hier nicht mehr gültig
                    Dim iRow As DataGridViewRowExt = TryCast(ctrlSearchList.SelectedRows(0), DataGridViewRowExt)
                    RowSelect(iRow)
                End If
            End If
        End If
    End Sub
    Private Sub RowSelect(row As DataGridViewRowExt)
        If row IsNot Nothing Then
            ' Rows whose key is no longer in the shared list are ignored, which leaves the
            ' previous selection in place.
            If MeGlob.Glob.SearchList.ContainsKey(row.Key) Then
                SearchSelect(MeGlob.Glob.SearchList(row.Key))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the search and shows its name. For a global search, publish, remove and rename need a
    ''' permission above 1 for the active user: with 2 they are enabled, with 1 they are disabled.
    ''' Other searches can be removed and renamed but not published. Any failure resets everything
    ''' as if nothing were selected.
    ''' </summary>
    Private Sub SearchSelect(sObj As IxsaLix.Types.Search.Object)
        Try
            If sObj IsNot Nothing Then
                meSelSearch = sObj
                Me.txtName.Text = meSelSearch.name
                If meSelSearch.type = IxsaLix.Types.Search.Location.global Then
                    If meSelSearch.Pms(VelneZa.User.Login.ActiveUser.Id) > 1 Then
                        Me.btnPublish.Enabled = True
                        Me.btnRemove.Enabled = True
                        Me.btnRename.Enabled = True
                    Else
                        Me.btnPublish.Enabled = False
                        Me.btnRemove.Enabled = False
                        Me.btnRename.Enabled = False
                    End If
                Else
                    Me.btnPublish.Enabled = False
                    Me.btnRemove.Enabled = True
                    Me.btnRename.Enabled = True
                End If

            Else
                txtName.Text = ""
                meSelSearch = Nothing
                Me.btnPublish.Enabled = False
                Me.btnRemove.Enabled = False
                Me.btnRename.Enabled = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            txtName.Text = ""
            meSelSearch = Nothing
            Me.btnPublish.Enabled = False
            Me.btnRemove.Enabled = False
            Me.btnRename.Enabled = False
        End Try

    End Sub

    Private Sub ctrlSearchList_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ctrlSearchList.CellDoubleClick
        ' RowIndex is -1 for the header row, so double-clicking a header does nothing. In save
        ' mode this runs the same save check, because the mode only affects the raised event.
        If e.RowIndex > -1 Then
            OpenOrExecuteSearch(SearchSelectType.Open)
        End If
    End Sub
    ''' <summary>
    ''' Returns isOK rather than a DialogResult, so the caller only learns whether the last OK or
    ''' Execute was accepted.
    ''' </summary>
    Overloads Function ShowDialog(owner As System.Windows.Forms.IWin32Window) As Boolean
        MyBase.ShowDialog(owner)
        Return Me.isOK
    End Function
    Overloads Function ShowDialog() As Boolean
        MyBase.ShowDialog()
        Return Me.isOK
    End Function

    Private Sub FormOpenSaveSearch_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        If Me.Visible = True Then
            ' Each showing starts with no result. A later row selection sets meSelSearch again
            ' through SearchSelect.
            isOK = False
            meSelSearch = Nothing
        End If
    End Sub

    Private Sub btnRename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRename.Click
        If (_actSelLocation <> IxsaLix.Types.Search.Location.quickSearches) Then
            If (ctrlSearchList.SelectedRows.Count > 0) Then
                Dim iKey As Long = CType(Me.ctrlSearchList.SelectedRows(0), DataGridViewRowExt).Key
                Dim sObj As IxsaLix.Types.Search.Object = MeGlob.Glob.SearchList(iKey)

                If (sObj IsNot Nothing) Then
                    ' InputBox returns an empty string when cancelled. SearchIO.Rename decides
                    ' whether that or any other name is accepted, and the grid cell and object
                    ' change only if it returns True.
                    Dim sNewName As String = InputBox(LngSelect.My.Resources.strings.pleaseEnterANewName, "", sObj.name)
                    If SearchIO.Rename(sObj, sNewName) Then
                        Me.ctrlSearchList.SelectedRows(0).Cells("colNme").Value = sNewName
                        sObj.name = sNewName
                    End If

                End If
            End If
        End If
    End Sub

    Private Sub btnPublish_Click(sender As Object, e As EventArgs) Handles btnPublish.Click
        Dim hFrm As New FormPublishResearch
        If SelectedSearch IsNot Nothing Then
            If SelectedSearch.type = IxsaLix.Types.Search.Location.global Then
                ' The publish form opens modelessly, owned by this dialog, and gets the search id
                ' and the active user's permission value. Only global searches can be published.
                hFrm.Show(Me, SelectedSearch.id, SelectedSearch.Pms(VelneZa.User.Login.ActiveUser.Id))
            End If
        End If
    End Sub

    Private Sub FormResearchOverview_Resize(sender As Object, e As EventArgs) Handles Me.Resize
    End Sub
    ''' <summary>
    ''' ResizeEnd fires once, after the user stops resizing, so the layout is recomputed then rather
    ''' than on every size step.
    ''' </summary>
    Private Sub FormResearchOverview_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        OnLayoutPerformed()
    End Sub

End Class
