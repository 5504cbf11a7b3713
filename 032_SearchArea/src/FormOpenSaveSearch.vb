' A dialog for picking a saved search to open, or a name and location to save one under. Init
' stores the mode and selects a location, and ctrlLocBox_ItemSelected then calls FillList, which
' shows either a grid of searches from Glob.SearchList or a folder view of .isf files. Selections
' in either view reach SearchSelect, which stores meSelSearch, copies its name into txtName and
' sets the Publish, Remove and Rename buttons. OK, Execute, a grid double-click and a selected
' file all end in OK_Click, which builds the result through FromFile or FromSearchList, raises
' SearchSelected when isOK is set, and hides the form. Showing the form again clears isOK and
' meSelSearch, so SelectedSearch must be read after ShowDialog returns.
Imports System.IO
Imports IxsaLix
Imports Common.Forms
Imports Common.Controls
Imports IxsaLix.Types
Imports Common.FileSystem
Imports ApplicantClass2.[Class]
Imports System.Text
Imports Common.Diagnostics
Imports INavOptions

Public Class FormOpenSaveSearch
    Inherits SipSimpleForm

    ''' <summary>
    ''' Raised only from OK_Click and only when isOK is True; t tells subscribers whether OK (Open)
    ''' or Execute was pressed.
    ''' </summary>
    Public Event SearchSelected(ByVal sObj As Types.Search.Object, ByVal t As SearchSelectType)

#Region "Variables"
    ''' <summary>
    ''' Result flag returned by both ShowDialog overloads; FromFile and FromSearchList set it, and
    ''' it is cleared by cancel/Escape and whenever the form becomes visible.
    ''' </summary>
    Public isOK As Boolean = False
    ''' <summary>
    ''' Set to True when the user confirms overwriting an existing name in save mode, in either the
    ''' file view or the search list.
    ''' </summary>
    Public replaceSelection As Boolean = False
    ''' <summary>
    ''' When not empty, the Load handler selects every grid row whose cell 1 equals this text.
    ''' </summary>
    Public defaultSelSearchName As String = ""
    ''' <summary>
    ''' Current selection; in save mode FromFile/FromSearchList replace it with a new object or with
    ''' the existing entry that has the same name.
    ''' </summary>
    Private meSelSearch As Types.Search.Object = Nothing
    ''' <summary>
    ''' The .isf file focused in the file view; Remove and Rename act on it only while
    ''' actSelLocation is ISF_File.
    ''' </summary>
    Private meSelFile As SipFile = Nothing
    Private meWindowType As ShowType
    ''' <summary>
    ''' Decides whether OK, Remove and Rename work on files or on the search grid; FillList updates
    ''' it for the four concrete locations and Init forces LoadDb in open mode.
    ''' </summary>
    Private actSelLocation As Types.Search.Location
#End Region

#Region "Enums"
    ''' <summary>
    ''' Mode stored by Init; open makes txtName read-only, save lets the user type the target name.
    ''' </summary>
    Public Enum ShowType
        open = 1
        save = 2
    End Enum

    Public Enum SearchSelectType
        Open = 1
        Execute = 2
    End Enum
#End Region

    Public Sub New()


        ' Any failure while building the form or reading header texts is reported and shown in a
        ' message box, so the constructor itself never throws.
        Try

            ' Dieser Aufruf ist für den Designer erforderlich.
            Application.EnableVisualStyles()
            InitializeComponent()

            ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
            colCrTme.HeaderText = LngSelect.LocalisationDb.GetLng(1478)
            colLMod.HeaderText = LngSelect.LocalisationDb.GetLng(1530)
            lModUsr.HeaderText = LngSelect.LocalisationDb.GetLng(1783)
            colPms.HeaderText = LngSelect.LocalisationDb.GetLng(1051)
            colOwner.HeaderText = LngSelect.LocalisationDb.GetLng(1057)


        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Hides or shows the location panel together with its separator; the getter reads only the
    ''' panel.
    ''' </summary>
    Public Property ShowLocation() As Boolean
        Get
            Return pnlLocation.Visible
        End Get
        Set(ByVal value As Boolean)
            pnlLocation.Visible = value
            pnlSep.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Escape is registered in the Load handler through AddKeyCombination; pressing it closes the
    ''' dialog as a cancel.
    ''' </summary>
    Private Sub FormOpenSaveSearch_KeyCombinataionPressed(ByVal k As System.Windows.Forms.Keys) Handles Me.KeyCombinationPressed
        If k = Keys.Escape Then
            CloseMe()
        End If

    End Sub
    Private Sub FormOpenSaveSearch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        lModUsr.Visible = True
        colPms.Visible = True
        colOwner.Visible = True
        ' Every row whose name matches is selected, so duplicate names give a multiple selection.
        If defaultSelSearchName <> "" Then
            For Each row As DataGridViewRow In ctrlSearchList.Rows
                If row.Cells(1).Value = defaultSelSearchName Then
                    row.Selected = True
                End If
            Next
        End If

        Me.AddKeyCombination(Keys.Escape)
    End Sub

    Public ReadOnly Property WindowType() As ShowType
        Get
            Return meWindowType
        End Get
    End Property

    ''' <summary>
    ''' Re-runs Init with the current mode and the Database location, which also refreshes
    ''' Glob.SearchList before the list is rebuilt.
    ''' </summary>
    Public Sub UpdateList()
        Init(WindowType, Search.Location.Database)
    End Sub

    ''' <summary>
    ''' The mode is stored first because FillList, FromFile and FromSearchList all read
    ''' meWindowType, and Glob.SearchList is refreshed before a location is selected so the grid is
    ''' filled from current data.
    ''' </summary>
    Public Sub Init(ByVal iType As ShowType, ByVal selLocation As Types.Search.Location)
        Me.meWindowType = iType

        ctrlLocBox.Items.Clear()

        ctrlSearchList.ResizeColumn = ctrlSearchList.Columns("colNme").Index

        Glob.SearchList.Refresh()
        ' Only the "Global" item, named "3", is added here; SelectItem below looks items up by the
        ' number of selLocation converted to a string, so the lookup finds this item only when
        ' that number is 3.
        AddLocBoxItem("Global", "3", img.Images(1))

        ' In open mode the location starts as LoadDb; FillList overwrites it if the selected key
        ' is SystemDrive, LoadDb, Database or ISF_File.
        If meWindowType = ShowType.open Then
            actSelLocation = Search.Location.LoadDb
        End If

        ctrlLocBox.SelectItem(ctrlLocBox.Items(CInt(selLocation).ToString))

        If meWindowType = ShowType.open Then
            txtName.ReadOnly = True
            Me.Text = LngSelect.LocalisationDb.GetLng(409) 'open search:
            btnOk.LngId = 13 'open
            Me.Icon = Icon.FromHandle(My.Resources.folder_horizontal_open.GetHicon)
        ElseIf meWindowType = ShowType.save Then
            txtName.ReadOnly = False
            Me.Text = LngSelect.LocalisationDb.GetLng(410) 'save search as:
            btnOk.LngId = 211 'save
            Me.Icon = Icon.FromHandle(My.Resources.disk.GetHicon)
        End If

    End Sub

    ''' <summary>
    ''' The Name given here is the key that Init uses to find the item when selecting a location.
    ''' </summary>
    Private Sub AddLocBoxItem(ByVal itemText As String, ByVal itemName As String, ByVal itemImage As System.Drawing.Image)
        ctrlLocBox.Items.Add(itemText, itemImage).Name = itemName
    End Sub

    ''' <summary>
    ''' The Execute button is the only path that raises SearchSelected with
    ''' SearchSelectType.Execute.
    ''' </summary>
    Public Sub SetExecuteButtonVisible(ByVal isVisible As Boolean)

        btnExecute.Visible = isVisible

    End Sub

    Private Sub btnExecute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExecute.Click
        OK_Click(SearchSelectType.Execute)
    End Sub
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        OK_Click(SearchSelectType.Open)
    End Sub

    ''' <summary>
    ''' Keys of zero or below are ignored, so FillList only receives positive location values.
    ''' </summary>
    Private Sub ctrlLocBox_ItemSelected(ByVal sender As Object, ByVal key As Long) Handles ctrlLocBox.ItemSelected
        If key > 0 Then
            FillList(key)
        End If

    End Sub
    ''' <summary>
    ''' For ISF_File the grid is hidden and the folder view shown at the standard path; for any
    ''' other key the grid is rebuilt from Glob.SearchList. SystemDrive, LoadDb and Database show
    ''' only searches of exactly that type, while All shows LoadDb and Database searches but skips
    ''' SystemDrive ones; any other key leaves the grid empty.
    ''' </summary>
    Private Sub FillList(ByVal type As Long)
        ' Seven cells per row: image, name, creation time, last change time, last modifier, owner
        ' and permission text; the same array is reused for every row.
        Dim data(6) As Object

        ctrlSearchList.Rows.Clear()

        ' Keys such as All leave actSelLocation unchanged, so OK, Remove and Rename keep the last
        ' concrete location.
        If type = Search.Location.SystemDrive Or type = Search.Location.LoadDb Or type = Search.Location.Database Or type = Search.Location.ISF_File Then actSelLocation = CType(type, Search.Location) 'Quickfix otherwise not correct search location

        If type = Search.Location.ISF_File Then
            ctrlFileList.Visible = True
            ctrlSearchList.Visible = False
            ctrlFileList.InitView(SipFolderView.StandartPath)
        Else
            ctrlFileList.Visible = False
            ctrlSearchList.Visible = True
            For Each obj As Types.Search.Object In Glob.SearchList.Values
                If obj.type = Search.Location.SystemDrive Or obj.type = Search.Location.LoadDb Then
                    data(0) = img.Images(0)
                ElseIf obj.type = Search.Location.Database Then
                    data(0) = img.Images(1)
                End If
                data(1) = obj.name
                ' Year-month-day with a 24-hour clock, so sorting these columns as text also sorts
                ' them by time.
                data(2) = obj.crTme.ToString("yyyy-MM-dd HH:mm:ss")
                data(3) = obj.lModTme.ToString("yyyy-MM-dd HH:mm:ss")
                data(4) = obj.lModUsrName
                data(5) = obj.ownerName
                ' Permission text is computed for the logged-in user, not for the owner.
                data(6) = obj.StrPms(Glob.User.Id)
                If type = Search.Location.SystemDrive Or type = Search.Location.LoadDb Or type = Search.Location.Database Then
                    If obj.type = type Then
                        ctrlSearchList.Rows.Add(obj.id, data)
                    End If
                ElseIf type = Search.Location.All Then
                    If obj.type = Search.Location.LoadDb Or obj.type = Search.Location.Database Then
                        ctrlSearchList.Rows.Add(obj.id, data)
                    End If
                End If
            Next
        End If

        ' After sorting by name, the selection is applied on a delayed thread (see SelectActRow).
        ctrlSearchList.Sort(colNme, System.ComponentModel.ListSortDirection.Ascending)
        SelectActRow(True)
    End Sub


    ''' <summary>
    ''' The mode-specific result is built first, SearchSelected is raised only on success, and the
    ''' form is hidden in every case, so a refused save still closes the dialog and ShowDialog
    ''' returns False.
    ''' </summary>
    Private Sub OK_Click(ByVal t As SearchSelectType)


        If actSelLocation = Search.Location.ISF_File Then
            FromFile()
        Else
            FromSearchList()
        End If

        If isOK Then
            RaiseEvent SearchSelected(meSelSearch, t)

        End If
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Open mode succeeds only when an .isf file has produced a search through SearchSelect. Save
    ''' mode fails on an empty trimmed name; otherwise it builds a new search with a cleaned file
    ''' name and asks before overwriting a name already in the folder. It then sets filePath to the
    ''' active folder plus "\" plus the name, so folder F and name N give F\N, and sets the type to
    ''' ISF_File.
    ''' </summary>
    Private Sub FromFile()

        If meWindowType = ShowType.open Then
            If meSelSearch IsNot Nothing Then
                isOK = True
            End If
        ElseIf meWindowType = ShowType.save Then
            isOK = True
            If txtName.Text.Trim.Length = 0 Then
                isOK = False
                Me.Hide()
                Return
            End If
            meSelSearch = New Types.Search.Object

            meSelSearch.name = SearchIO.GetValidSearchFileName(txtName.Text.Trim())

            If ctrlFileList.Contains(meSelSearch.name) Then

                If MessageBox.Show(LngSelect.LocalisationDb.GetLng(2307), "Name already exists", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    isOK = True
                    replaceSelection = True

                Else
                    isOK = False
                    Return
                End If

            End If

            meSelSearch.filePath = ctrlFileList.ActiveFolder.FullPath & "\" & meSelSearch.name
            meSelSearch.type = Search.Location.ISF_File
        End If
    End Sub

    ''' <summary>
    ''' Open mode validates the selected search and succeeds if one is selected. Save mode fails on
    ''' an empty name, refuses to overwrite a Database search under its own name when Pms is below
    ''' 2, and otherwise builds a new search; if the name already exists at the current location and
    ''' the user confirms, the existing entry under id is used instead, so the save replaces it.
    ''' </summary>
    Private Sub FromSearchList()
        Dim id As Long = 0
        Dim dBox As DialogBox = New DialogBox

        If meWindowType = ShowType.open Then
            If meSelSearch IsNot Nothing Then
                SearchIO.SetSearchObjectValid(meSelSearch) 'search filter wirken sich sofort auf letztes gespeicherte suche aus
                isOK = True
            End If
        ElseIf meWindowType = ShowType.save Then
            isOK = True
            If txtName.Text.Trim.Length = 0 Then
                isOK = False
                Return
            End If

            ' The permission check applies only when the typed name equals the selected search's
            ' name; a different name creates a new entry instead.
            If meSelSearch IsNot Nothing AndAlso meSelSearch.Pms < 2 AndAlso meSelSearch.type = Search.Location.Database AndAlso txtName.Text = meSelSearch.name Then
                dBox.ShowOk("No permission.")
                isOK = False
                Return
            End If

            meSelSearch = New Types.Search.Object
            meSelSearch.name = txtName.Text.Trim

            If Glob.SearchList.IsNameInList(meSelSearch.name, actSelLocation, id) Then

                If MessageBox.Show(LngSelect.LocalisationDb.GetLng(2307), "Name already exists", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    isOK = True
                    replaceSelection = True
                    meSelSearch = CType(Glob.SearchList(id), Types.Search.Object)

                Else
                    isOK = False
                End If

            End If

            ' The type is set even after the user declines the overwrite, but isOK is then False,
            ' so no event is raised.
            meSelSearch.type = actSelLocation


        End If
    End Sub

    ''' <summary>
    ''' Valid after ShowDialog returns True; showing the form again resets it to Nothing.
    ''' </summary>
    Public ReadOnly Property SelectedSearch() As Types.Search.Object
        Get
            Return meSelSearch
        End Get
    End Property


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        CloseMe()
    End Sub

    ''' <summary>
    ''' Goes through Invoke so it can be called from the key handler and the Cancel button alike;
    ''' clearing isOK makes ShowDialog return False.
    ''' </summary>
    Private Sub CloseMe()

        Me.Invoke(New MethodInvoker(Sub() INVOKE_CloseMe()))

    End Sub
    Private Sub INVOKE_CloseMe()
        isOK = False
        meSelSearch = Nothing
        Me.Hide()
    End Sub

    ''' <summary>
    ''' In file mode the focused file is deleted from disk, and reassigning ActiveFolder to itself
    ''' reloads the listing. In list mode any places that use the search are listed in an OK/Cancel
    ''' warning, otherwise a plain yes/no prompt is shown, and the search is then removed.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click

        Dim sObj As Types.Search.Object
        Dim row As SipViewRow
        Dim rowId As Long
        Dim dBox As DialogBox

        If actSelLocation = Search.Location.ISF_File Then
            If meSelFile IsNot Nothing Then
                File.Delete(meSelFile.FullPath)
                meSelSearch = Nothing
                meSelFile = Nothing
                ctrlFileList.ActiveFolder = ctrlFileList.ActiveFolder
            End If
        Else

            If ctrlSearchList.SelectedRows.Count > 0 Then
                row = ctrlSearchList.SelectedRows(0)
                rowId = row.Key
                sObj = CType(Glob.SearchList(rowId), Types.Search.Object)

                Dim tmpList As List(Of String) = SearchIO.GetSearchInfo(rowId)
                If tmpList.Count > 0 Then
                    Dim tmpStr As StringBuilder = New StringBuilder
                    tmpStr.Append("Search is used for monitoring or in other searches: ")
                    tmpStr.AppendLine("")
                    tmpStr.AppendLine("")
                    For Each str As String In tmpList
                        tmpStr.AppendLine(str)
                    Next
                    tmpStr.AppendLine("")
                    tmpStr.AppendLine("")
                    tmpStr.Append("Deleting this search may cause errors in monitoring or modify other saved searches.")

                    If MsgBox(tmpStr.ToString, MsgBoxStyle.OkCancel, "Delete search") = MsgBoxResult.Cancel Then
                        Exit Sub
                    End If

                Else
                    dBox = New DialogBox
                    dBox.ShowYesNo("Do you really want to remove '" & sObj.name & "'", "Remove search", dBox.Images.Question)
                    If dBox.ClickedButton IsNot dBox.Buttons.Yes Then
                        Exit Sub
                    End If
                End If

                If sObj IsNot Nothing Then
                    ' The search is taken out of all server tree segments before SearchIO.Remove,
                    ' and the grid row is dropped only when Remove returns True.
                    Glob.ServerTreeList.RemoveSearchFromAllSegments(rowId)
                    If SearchIO.Remove(sObj) Then
                        ctrlSearchList.Rows.Remove(rowId)
                    End If
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' An empty selection goes through SearchSelect(Nothing), which clears txtName and disables
    ''' Publish, Remove and Rename.
    ''' </summary>
    Private Sub ctrlSearchList_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctrlSearchList.SelectionChanged
        If ctrlSearchList.SelectedRows.Count > 0 Then
            RowSelect(ctrlSearchList.SelectedRows(0))
        Else
            SearchSelect(Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The delayed path runs on a new thread that waits 300 ms and then marshals back to the UI
    ''' thread, so the selection is applied after the current fill and sort have returned.
    ''' </summary>
    Private Sub SelectActRow(ByVal delayed As Boolean)
        If delayed Then
            Dim td As Threading.Thread = New Threading.Thread(AddressOf THREAD_SelectActRow)
            td.Start()
        Else
            SelectActRow()
        End If
    End Sub

    Private Sub THREAD_SelectActRow()
        Try
            Threading.Thread.Sleep(300)
            If ctrlSearchList.InvokeRequired Then
                ctrlSearchList.Invoke(New MethodInvoker(Sub() SelectActRow()))
            Else
                SelectActRow()
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Works on whichever view is visible: one selected row is used as is, several are reduced to
    ''' the row at index 0, and no selection changes nothing.
    ''' </summary>
    Private Sub SelectActRow()

        If ctrlFileList.Visible Then
            If ctrlFileList.SelectedRows.Count > 0 Then
                If ctrlFileList.SelectedRows.Count = 1 Then
                    RowSelect(ctrlFileList.SelectedRows(0))
                Else
                    ctrlFileList.ClearSelection()
                    ctrlFileList.Rows.ItemByIndex(0L).Selected = True
                    RowSelect(ctrlFileList.SelectedRows(0))
                End If
            End If
        Else
            If ctrlSearchList.SelectedRows.Count > 0 Then
                If ctrlSearchList.SelectedRows.Count = 1 Then
                    RowSelect(ctrlSearchList.SelectedRows(0))
                Else
                    ctrlSearchList.ClearSelection()
                    ctrlSearchList.Rows.ItemByIndex(0L).Selected = True
                    RowSelect(ctrlSearchList.SelectedRows(0))
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Rows whose key is not in Glob.SearchList are ignored and leave the current selection
    ''' unchanged.
    ''' </summary>
    Private Sub RowSelect(ByVal row As SipViewRow)
        If Glob.SearchList.Contains(row.Key) Then
            SearchSelect(CType(Glob.SearchList(row.Key), Types.Search.Object))
        End If
    End Sub

    ''' <summary>
    ''' Database searches enable Publish, Remove and Rename only when the user's Pms is above 1 (2
    ''' enables them, 1 disables them); other types always allow Remove and Rename but never
    ''' Publish. Nothing or an exception clears the name and the selection and disables all three
    ''' buttons.
    ''' </summary>
    Private Sub SearchSelect(ByVal sObj As Types.Search.Object)
        Try
            If sObj IsNot Nothing Then
                meSelSearch = sObj
                txtName.Text = meSelSearch.name

                If meSelSearch.type = Search.Location.Database Then
                    If meSelSearch.Pms(Glob.User.Id) > 1 Then
                        btnPublish.Enabled = True
                        btnRemove.Enabled = True
                        btnRename.Enabled = True
                    Else
                        btnPublish.Enabled = False
                        btnRemove.Enabled = False
                        btnRename.Enabled = False
                    End If
                Else
                    btnPublish.Enabled = False
                    btnRemove.Enabled = True
                    btnRename.Enabled = True
                End If
            Else
                txtName.Text = ""
                meSelSearch = Nothing

                btnPublish.Enabled = False
                btnRemove.Enabled = False
                btnRename.Enabled = False
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            txtName.Text = ""
            meSelSearch = Nothing
            btnPublish.Enabled = False
            btnRemove.Enabled = False
            btnRename.Enabled = False
        End Try
    End Sub

    Private Sub ctrlSearchList_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ctrlSearchList.CellDoubleClick

        ' Header double-clicks give RowIndex -1 and are ignored; a row double-click acts like OK.
        If e.RowIndex > -1 Then

            OK_Click(SearchSelectType.Open)
        End If

    End Sub


    ''' <summary>
    ''' Returns isOK instead of a DialogResult; the dialog ends through Me.Hide, which closes a
    ''' modal ShowDialog.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal owner As IWin32Window) As Boolean
        MyBase.ShowDialog(owner)
        Return isOK
    End Function

    Public Overloads Function ShowDialog() As Boolean
        MyBase.ShowDialog()
        Return isOK
    End Function

    Private Sub ctrlSearchList_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ctrlSearchList.DragDrop

    End Sub

    ''' <summary>
    ''' Reads the first selected row, so a selection must exist; the drag carries the search under
    ''' "searchObject", "SearchArea" as its source, and further data added by SearchIO.
    ''' </summary>
    Private Sub ctrlSearchList_PreDragDrop(ByRef data As Object, ByRef allowedEffects As System.Windows.Forms.DragDropEffects, ByVal control As Boolean, ByVal shift As Boolean, ByVal alt As Boolean) Handles ctrlSearchList.PreDragDrop
        Dim sObjId As Long = CType(ctrlSearchList.SelectedRows(0), SipViewRow).Key


        If Glob.SearchList.Contains(sObjId) Then

            CType(data, DataObject).SetData("searchObject", Glob.SearchList(sObjId))
            CType(data, DataObject).SetData("sourceLocation", "SearchArea")
            allowedEffects = DragDropEffects.Move

            SearchIO.AddDataToDataObject(CType(data, DataObject), CType(Glob.SearchList(sObjId), Types.Search.Object))

        End If

    End Sub

    ''' <summary>
    ''' Only files with the extension ".isf" are parsed into a search object; for other files data
    ''' is set to Nothing and searchObj stays Nothing.
    ''' </summary>
    Private Sub ctrlFileList_PreDragDrop(ByRef data As Object, ByRef allowedEffects As System.Windows.Forms.DragDropEffects, ByVal control As Boolean, ByVal shift As Boolean, ByVal alt As Boolean) Handles ctrlFileList.PreDragDrop
        Dim fileName As String = CStr(ctrlFileList.SelectedRows(0).Cells("colName").Value)
        Dim path As String = ctrlFileList.ActiveFolder.FullPath & "\" & fileName
        Dim fInfo As FileInfo = New FileInfo(path)

        Dim searchObj As Object = Nothing
        If fInfo.Extension.Equals(".isf") Then
            searchObj = SearchIO.SearchObjectFromFile(path)
            If searchObj IsNot Nothing Then
                CType(data, DataObject).SetData("searchObject", searchObj)
                CType(data, DataObject).SetData("sourceLocation", "SearchArea")
            End If
        Else
            data = Nothing
        End If
        allowedEffects = DragDropEffects.Move

        SearchIO.AddDataToDataObject(CType(data, DataObject), CType(searchObj, Types.Search.Object))
    End Sub

    ''' <summary>
    ''' Hidden or system entries are removed from the view except ".." and drives; .isf files,
    ''' matched case-insensitively, are drawn in blue with image 3.
    ''' </summary>
    Private Sub ctrlFileList_ItemAdded(ByVal row As Common.Controls.SipViewRow, ByVal fileSystemItem As Common.FileSystem.SipFileSystemItem) Handles ctrlFileList.ItemAdded

        Dim isDrive As Boolean = False
        If TypeOf (fileSystemItem) Is SipFolder Then
            If CType(fileSystemItem, SipFolder).IsDrive Then
                isDrive = True
            End If
        End If

        If (fileSystemItem.Attributes And FileAttributes.Hidden) = FileAttributes.Hidden _
            Or (fileSystemItem.Attributes And FileAttributes.System) = FileAttributes.System Then
            If fileSystemItem.Name = ".." Or isDrive Then
                'leave .. and drive-entries visible
            Else
                ctrlFileList.Rows.Remove(row)
            End If

        ElseIf TypeOf (fileSystemItem) Is SipFile Then

            Dim tmpFile As SipFile = CType(fileSystemItem, SipFile)

            If tmpFile.File.Extension.ToLower.Equals(".isf") Then
                row.Cells("colName").Style.ForeColor = Color.Blue
                row.Cells("colImg").Value = img.Images(3)
            End If

        End If

    End Sub

    ''' <summary>
    ''' An .isf file is parsed and passed to SearchSelect, which clears the selection if parsing
    ''' returns Nothing; any other file clears both meSelSearch and meSelFile, so Remove and Rename
    ''' then do nothing.
    ''' </summary>
    Private Sub ctrlFileList_FileFocused(ByVal file As Common.FileSystem.SipFile) Handles ctrlFileList.FileFocused
        meSelFile = file
        If file.File.Extension.ToLower.Equals(".isf") Then
            SearchSelect(SearchIO.SearchObjectFromFile(file.FullPath))
        Else
            meSelSearch = Nothing
            meSelFile = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same parsing as on focus, followed at once by OK_Click as Open.
    ''' </summary>
    Private Sub ctrlFileList_FileSelected(ByVal file As Common.FileSystem.SipFile) Handles ctrlFileList.FileSelected
        If file.File.Extension.ToLower.Equals(".isf") Then
            SearchSelect(SearchIO.SearchObjectFromFile(file.FullPath))
            OK_Click(SearchSelectType.Open)
        Else
            meSelSearch = Nothing
            meSelFile = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Each time the dialog is shown the previous result is dropped, and reassigning ActiveFolder
    ''' to itself reloads the folder listing.
    ''' </summary>
    Private Sub FormOpenSaveSearch_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            isOK = False
            meSelSearch = Nothing
            ctrlFileList.ActiveFolder = ctrlFileList.ActiveFolder
        End If
    End Sub

    ''' <summary>
    ''' In file mode a cancelled, empty or unchanged name is skipped; otherwise the name is cleaned
    ''' and trimmed, the file is moved within its own directory, and the cell and listing are
    ''' updated. In list mode SearchIO.Rename decides, and the grid cell and the object's name
    ''' change only when it returns True.
    ''' </summary>
    Private Sub btnRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRename.Click
        Dim sObj As Types.Search.Object
        Dim row As SipViewRow
        Dim rowId As Long

        If actSelLocation = Search.Location.ISF_File Then

            If meSelFile IsNot Nothing Then
                Dim newFileName As String = Microsoft.VisualBasic.InputBox(LngSelect.LocalisationDb.GetLng(2309), "", meSelFile.Name)
                If newFileName.Length > 0 AndAlso newFileName <> meSelFile.Name Then
                    newFileName = SearchIO.GetValidSearchFileName(newFileName).Trim
                    File.Move(meSelFile.FullPath, meSelFile.File.DirectoryName & "\" & newFileName)
                    ctrlFileList.SelectedRows(0).Cells("colName").Value = newFileName
                    ctrlFileList.ActiveFolder = ctrlFileList.ActiveFolder     'Aktualisierung
                End If
            End If

        Else

            If ctrlSearchList.SelectedRows.Count > 0 Then
                row = ctrlSearchList.SelectedRows(0)
                rowId = row.Key
                sObj = CType(Glob.SearchList(rowId), Types.Search.Object)


                If sObj IsNot Nothing Then

                    Dim newFileName As String = Microsoft.VisualBasic.InputBox(LngSelect.LocalisationDb.GetLng(2309), "", sObj.name)
                    If SearchIO.Rename(sObj, newFileName) Then
                        ctrlSearchList.SelectedRows(0).Cells("colNme").Value = newFileName
                        sObj.name = newFileName
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only Database searches can be published; the search id and the current user's Pms are passed
    ''' to FormPublishSearch, which is shown owned by this form.
    ''' </summary>
    Private Sub btnPublish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPublish.Click

        Dim form As FormPublishSearch = New FormPublishSearch

        If SelectedSearch IsNot Nothing Then
            If SelectedSearch.type = Search.Location.Database Then
                form.Show(Me, SelectedSearch.id, SelectedSearch.Pms(Glob.User.Id))
            End If
        End If


    End Sub
End Class
