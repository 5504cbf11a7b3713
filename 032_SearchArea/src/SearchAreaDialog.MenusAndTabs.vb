' Handles the search dialog's menus and tabs. This covers the two result-set drop-down buttons for
' appending and saving, the popped-out menu buttons that raise events for the host, drag-and-drop
' over Panel3, the search report, and which search tab is shown first. INVOKE_SetResultSetItems
' builds both drop-downs from the global result-set list, and ShowResSetWindow adds whatever the
' selection window returns. The startUpTab field ties ShowStartUpSearchTab, InitCBxShowOnStart and
' the check-box handler together, and cBxInit marks when the check mark is being set in code.
Imports LngSelect.Lang
Imports INavOptions
Imports INavOptions.SimpleInterface
Imports Common.Forms
Imports Common.Controls
Imports IxsaLix.Tools
Imports IxsaLix.Types.Search
Imports Common.Diagnostics
Imports IxsaLix.Types
Imports Ex
Imports SearchObject = IxsaLix.Types.Search.[Object]

Partial Public Class SearchAreaDialog
    Inherits Common.Forms.SipSimpleForm



    ''' <summary>
    ''' The four Show events are raised below with the dialog's parent control as the argument.
    ''' </summary>
    Public Delegate Sub ShowWordListEventHandler(parent As Control)
    Public Delegate Sub ShowSearchHistoryEventHandler(parent As Control)
    Public Delegate Sub ShowResultSetListEventHandler(parent As Control)
    Public Delegate Sub ShowSearchTreeEventHandler(parent As Control)
    Public Delegate Sub SearchAdvancedEventHandler(sObj As SearchObject, search As SearchBase, SearchInResult As Boolean, FullTextTerms As String)
    Public Delegate Sub SearchPatNoEventHandler(patNoLst As List(Of PatentNumberParser.TypePatNo), patNoSearchOptions As PatSearchOption)


#Region "ResultSet"

    ''' <summary>
    ''' Rebuilds both drop-downs while keeping their selections: the selected keys are saved, the
    ''' lists cleared and refilled, and the saved keys set again.
    ''' </summary>
    Private Sub INVOKE_SetResultSetItems()
        Dim sResultSetItem1 As Common.Controls.SipDropDownButton = DirectCast(btnAppendResSet, SipDropDownButton)
        Dim selectedAppendItem As String = sResultSetItem1.SelectedKey
        Dim sResultSetItem2 As Common.Controls.SipDropDownButton = DirectCast(btnSaveResSet, SipDropDownButton)
        Dim selectedSaveItem As String = sResultSetItem2.SelectedKey

        If selectedAppendItem.Trim.Length = 0 Then
            selectedAppendItem = "-29"
        End If

        If selectedSaveItem.Trim.Length = 0 Then
            selectedSaveItem = "-29"
        End If

        DirectCast(btnAppendResSet, SipDropDownButton).Items.Clear()
        DirectCast(btnSaveResSet, SipDropDownButton).Items.Clear()

        DirectCast(btnAppendResSet, SipDropDownButton).Items.Add(MakeNewItem(-29, "<none>"))
        DirectCast(btnSaveResSet, SipDropDownButton).Items.Add(MakeNewItem(-29, "<none>"))

        Dim itemNames As String() = {}
        If Not MeGlob.Glob.ResultSet Is Nothing Then
            For Each item In MeGlob.Glob.ResultSet.List
                ' ReDim Preserve grows the array by one slot per set and keeps the earlier names.
                ReDim Preserve itemNames(itemNames.Length)
                itemNames(itemNames.Length - 1) = item.name
            Next

            'Make sorted list of result set names

            If itemNames.Length < 50 Then 'Ensure that only alphabetized order used if smaller then 50.
                Common.Tools.Text.Sorter.SortStringList(itemNames)

                ' Each sorted name is matched back to a set case-insensitively, ignoring
                ' surrounding spaces; when two sets share a name, the first matching set is added
                ' once for each copy of the name.
                For Each name As String In itemNames
                    For Each item In MeGlob.Glob.ResultSet.List
                        If item.name.tolower.trim.equals(name.Trim.ToLower) Then
                            DirectCast(btnAppendResSet, SipDropDownButton).Items.Add(MakeNewItem(item.key, item.name))
                            DirectCast(btnSaveResSet, SipDropDownButton).Items.Add(MakeNewItem(item.key, item.name))
                            Exit For
                        End If
                    Next
                Next
            End If
        End If

        ' <new>, with key -59, exists only in the save list.
        SetSaveListItem(-59, "<new>")

        ' noDropDownItemSelect is True only while the saved keys are being set again.
        noDropDownItemSelect = True
        DirectCast(btnAppendResSet, SipDropDownButton).SelectedKey = selectedAppendItem
        DirectCast(btnSaveResSet, SipDropDownButton).SelectedKey = selectedSaveItem
        noDropDownItemSelect = False

        ' Tooltips take the button text as it stands after the keys are set.
        DirectCast(btnSaveResSet, SipSimpleButton).ToolTip = btnSaveResSet.Text
        DirectCast(btnAppendResSet, SipSimpleButton).ToolTip = btnAppendResSet.Text
    End Sub

    ''' <summary>
    ''' The item's Name holds the key as text, and that is what the key lookups RemoveByKey and
    ''' ContainsKey match.
    ''' </summary>
    Private Function MakeNewItem(inId As Long, inText As String) As ToolStripMenuItem
        Dim newItem As New ToolStripMenuItem
        newItem.Text = inText
        newItem.Name = inId.ToString

        Return newItem
    End Function

    ''' <summary>
    ''' Removing the item first keeps one entry per key and puts it back at the end of the list.
    ''' </summary>
    Private Sub SetSaveListItem(inId As Long, inText As String)
        DirectCast(btnSaveResSet, SipDropDownButton).Items.RemoveByKey(inId.ToString)
        DirectCast(btnSaveResSet, SipDropDownButton).Items.Add(MakeNewItem(inId, inText))
    End Sub

    Private Sub btnShowResSetSave_Click(sender As Object, e As EventArgs) Handles btnShowResSetSave.Click
        ShowResSetWindow(btnSaveResSet)
    End Sub

    Private Sub btnShowResSetAppend_Click(sender As Object, e As EventArgs) Handles btnShowResSetAppend.Click
        ShowResSetWindow(btnAppendResSet)
    End Sub

    ''' <summary>
    ''' Opens the result-set selection window, passing the current key (0 if it is not numeric) and
    ''' whether the save button called it. If the window reports OK and ResultSelected is False, the
    ''' returned id is added to the list if it is missing and then selected.
    ''' </summary>
    Private Sub ShowResSetWindow(lstCtrl As LngSelect.LocalisedControls.SipToolStripDropDownButtonControl)
        Try

            Dim rs As IDownloadAreaFormResultSet = DownloadAreaFormResultSet.g_DownloadAreaFormResultSet
            Dim selectedResSetItem As Long = 0

            If IsNumeric(DirectCast(lstCtrl, Common.Controls.SipDropDownButton).SelectedKey) Then
                selectedResSetItem = Convert.ToInt32(DirectCast(lstCtrl, SipDropDownButton).SelectedKey)
            End If

            rs.OpenForSelect(selectedResSetItem, lstCtrl Is btnSaveResSet)


            If rs.IsOk Then
                If Not rs.ResultSelected Then

                    ' An id of -99 replaces any earlier -99 entry in the save list with the
                    ' returned name, then moves <new> back below it.
                    If rs.SelectedResultId = -99 Then
                        SetSaveListItem(-99, rs.SelectedResultName)
                        SetSaveListItem(-59, "<new>")
                    End If

                    If Not DirectCast(lstCtrl, SipDropDownButton).Items.ContainsKey(rs.SelectedResultId.ToString) Then
                        DirectCast(lstCtrl, SipDropDownButton).Items.Add(MakeNewItem(rs.SelectedResultId, rs.SelectedResultName))
                    End If
                    DirectCast(lstCtrl, SipDropDownButton).SelectedKey = rs.SelectedResultId
                End If
            End If

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

#End Region
#Region "PoppedOutMenu"

    ''' <summary>
    ''' The popped-out menu buttons only raise events, so the work is done by whichever handlers the
    ''' host attaches.
    ''' </summary>
    Private Sub btnSearchWord_Click(sender As Object, e As EventArgs) Handles btnSearchWord.Click
        RaiseEvent ShowWordList(Me.Parent)
    End Sub

    Private Sub btnSearchHistory_Click(sender As Object, e As EventArgs) Handles btnSearchHistory.Click
        Try
            ' RaiseEvent runs the handlers at once, so an exception in a handler is caught,
            ' reported and shown here.
            RaiseEvent ShowSearchHistory(Me.Parent)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub btnResultSetList_Click(sender As Object, e As EventArgs) Handles btnResultSetList.Click
        RaiseEvent ShowResultSetList(Me.Parent)
    End Sub

    Private Sub btnSearchTree_Click(sender As Object, e As EventArgs) Handles btnSearchTree.Click
        RaiseEvent ShowSearchTree(Me.Parent)
    End Sub

    Private Sub pnlMainSearchContainer_BackColorChanged(sender As Object, e As EventArgs) Handles pnlMainSearchContainer.BackColorChanged
        ' Panel3 follows the container's back colour.
        Panel3.BackColor = pnlMainSearchContainer.BackColor
    End Sub

    Private Sub Panel3_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Panel3.DragEnter
        ' Drag events over Panel3 are passed to SearchManager with the main container as the
        ' target, so a drop on the panel is handled as a drop on the container.
        SearchManager.TopContainer_DragEnter(pnlMainSearchContainer, e)
    End Sub

    Private Sub Panel3_DragLeave(sender As Object, e As System.EventArgs) Handles Panel3.DragLeave
        SearchManager.TopContainer_DragLeave(pnlMainSearchContainer, e)
    End Sub

    Private Sub Panel3_DragOver(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Panel3.DragOver
        SearchManager.TopContainer_DragOver(pnlMainSearchContainer, e)
    End Sub

    Private Sub Panel3_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Panel3.DragDrop
        SearchManager.TopContainer_DragDrop(pnlMainSearchContainer, e)
    End Sub

    ''' <summary>
    ''' Writes the report to a .txt file in a temporary directory and opens it with Process.Start.
    ''' The unique key gives the file name, made non-negative so the name has no minus sign.
    ''' </summary>
    Private Sub btnSearchReport_Click(sender As Object, e As EventArgs) Handles btnSrchReport.Click
        Try
            Dim temp As New INavOptions.TempDirectory
            Dim r = SearchManager.MakeSearchReport
            Dim key = Common.Tools.UniqueKey.CreateKey()
            If key < 0 Then key = -key
            Dim path = temp.Directory & "\" & key.ToString & ".txt"
            IO.File.WriteAllText(path, r)
            Diagnostics.Process.Start(path)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Puts one space in front of each button text; every call adds one more.
    ''' </summary>
    Private Sub SetBtnSpace()
        btnSaveAs.Text = " " & btnSaveAs.Text
        btnSave.Text = " " & btnSave.Text
        btnOpenSearch.Text = " " & btnOpenSearch.Text
        btnTools.Text = " " & btnTools.Text
        btnClear.Text = " " & btnClear.Text
        btnPhrase.Text = " " & btnPhrase.Text
        btnPatentunit.Text = " " & btnPatentunit.Text
        btnPeriod.Text = " " & btnPeriod.Text
        btnApplicant.Text = " " & btnApplicant.Text
        btnInventor.Text = " " & btnInventor.Text
        btnCountry.Text = " " & btnCountry.Text
        btnKindOfDoc.Text = " " & btnKindOfDoc.Text
        btnLegStat.Text = " " & btnLegStat.Text
        btnIPC.Text = " " & btnIPC.Text
        btnPublicSegment.Text = " " & btnPublicSegment.Text
        btnResultSet.Text = " " & btnResultSet.Text
        btnFamCmt.Text = " " & btnFamCmt.Text
        btnNewCont.Text = " " & btnNewCont.Text
        btnDocCmt.Text = " " & btnDocCmt.Text
        btnAddFldPub.Text = " " & btnAddFldPub.Text
        btnFindInResult.Text = " " & btnFindInResult.Text
        btnStartSearch.Text = " " & btnStartSearch.Text
        btnExit.Text = " " & btnExit.Text

    End Sub

    ''' <summary>
    ''' Handles btnChkStd.Click, and does nothing while cBxInit is set. When the box is checked, the
    ''' current tab is stored as the start-up tab (1 advanced, 2 simple, 3 patent number) in the
    ''' option showOnStartSearchType; unchecking stores nothing.
    ''' </summary>
    Private Sub cBxShow_CheckedChanged(sender As Object, e As EventArgs) Handles btnChkStd.Click
        If cBxInit = True Then
            Exit Sub
        End If
        If (btnChkStd.Checked) Then
            If tabCtrlSearch.SelectedTab.Name = "tabAdvSearch" Then
                startUpTab = 1
            ElseIf tabCtrlSearch.SelectedTab.Name = "tabSimpleSearch" Then
                startUpTab = 2
            ElseIf tabCtrlSearch.SelectedTab.Name = "tabPatNoSearch" Then
                startUpTab = 3
            End If
            SimpleInterface.Default.OptionNum("showOnStartSearchType") = startUpTab
        End If
    End Sub


    ''' <summary>
    ''' Checks the box only when the tab shown is the start-up tab; cBxInit makes the click handler
    ''' return if it runs during this.
    ''' </summary>
    Private Sub InitCBxShowOnStart()
        cBxInit = True 'Anger att det sker initiering
        If (tabCtrlSearch.SelectedTab.Name = "tabAdvSearch" And startUpTab = 1) Or
            (tabCtrlSearch.SelectedTab.Name = "tabSimpleSearch" And startUpTab = 2) Or
            (tabCtrlSearch.SelectedTab.Name = "tabPatNoSearch" And startUpTab = 3) Then
            btnChkStd.Checked = (True)
        Else
            btnChkStd.Checked = (False)
        End If
        cBxInit = False 'Anger att initeringen tagit slut
    End Sub

    ''' <summary>
    ''' Picks the tab to show. If startUpTab is 0, the stored option is used; if that is also 0, a
    ''' Standard licence gives 2 (simple) and any other gives 1 (advanced). A non-zero activeTab
    ''' overrides startUpTab. Example: no stored option, a Standard licence and activeTab 0 open the
    ''' simple tab.
    ''' </summary>
    Private Sub ShowStartUpSearchTab()
        If startUpTab = 0 Then
            startUpTab = SimpleInterface.Default.OptionNum("showOnStartSearchType")
            If startUpTab = 0 Then
                If IxsaLix.LicenceInfo.IsStandard Then
                    startUpTab = 2
                Else
                    startUpTab = 1
                End If
            End If
        End If
        Dim showTab As Long
        If activeTab = 0 Then
            showTab = startUpTab
        Else
            showTab = activeTab
        End If

        If showTab = 1 Then
            tabCtrlSearch.SelectedTab = tabAdvSearch
            ' btnSimple2Adv is hidden here only when the advanced tab is chosen.
            btnSimple2Adv.Visible = False
        ElseIf showTab = 2 Then
            tabCtrlSearch.SelectedTab = tabSimpleSearch
        ElseIf showTab = 3 Then
            tabCtrlSearch.SelectedTab = tabPatNoSearch
        End If
        lastActiveTab = tabCtrlSearch.SelectedTab
        InitCBxShowOnStart()
    End Sub

    ''' <summary>
    ''' Gives the current search the user's id as owner and opens it in the advanced panel; the tab
    ''' switches even when there is no search object.
    ''' </summary>
    Private Sub btnSimple2Adv_Click(sender As Object, e As EventArgs) Handles btnSimple2Adv.Click
        Dim sObj As SearchObject
        sObj = SearchManager.GetSearchObject()
        If Not sObj Is Nothing Then
            sObj.ownerId = MeGlob.Glob.User.Id
            Dim bOK As Boolean = pnlMainSearchContainer.OpenFromSearchObj(sObj, False, True)
        End If
        Me.tabCtrlSearch.SelectedTab = Me.tabAdvSearch
    End Sub

    ''' <summary>
    ''' After initialisation, only a change to unchecked is checked here: if the user's search is
    ''' not active or its validity date has passed, a message is shown and the change is cancelled.
    ''' </summary>
    Private Sub btnPubSgtSrch_CheckedChanged(sender As Object, newCheckState As Boolean, ByRef cancel As Boolean) Handles btnPubSgtSrch.CheckedChanged
        If initDone AndAlso newCheckState = False Then
            If MeGlob.Glob.User.SearchActive = False Or MeGlob.Glob.User.SearchValid < Date.Now Then
                MsgBox("Your search service has expired. You need a valid search service to start a global search.")
                cancel = True

            End If
        End If
    End Sub

    ''' <summary>
    ''' After a change of language: each localised control reads its text again, and the open,
    ''' save and tools menus are built anew.
    ''' </summary>
    Public Sub Translate()
        TranslateControls(Me)
        InitOpenSaveButtons()
        SetToolsItems()
    End Sub

    Private Shared Sub TranslateControls(ByVal parent As Control)
        For Each c As Control In parent.Controls
            Dim l As LngSelect.ILocalisable = TryCast(c, LngSelect.ILocalisable)
            ' Controls with LngId 0 are skipped; the recursion also reaches controls nested at any
            ' depth.
            If l IsNot Nothing AndAlso l.LngId <> 0 Then l.LngId = l.LngId
            TranslateControls(c)
        Next
    End Sub
End Class
