' Handles the main overview form's menu and toolbar commands: analyses, workflow dialogs, user
' options, result-list view and filter settings, and hiding of auxiliary windows. The analysis
' commands share one chart-creator object. It is created on first use and published to the global
' state when that has none, and its AddIpcToSearch event feeds chosen classes back into the search
' dialog. View, filter and column menu clicks compute the inverted check state and pass it to
' ViewOrFilterButtonChecked or AddResultListViewOption_AdditionalFields, which change result-list
' options, sync the filter button and refresh the list. The filter button's on/off state is kept
' in its Tag (1 or 0) and in _bIsFilterEnabled, which EnableFilter sets together.
' AusblendenOffenerFenster hides open satellite windows and sets one flag for each window it hid.
Option Explicit On

Imports System.Runtime.InteropServices


Imports ChartCreator.ChartControls
Imports ChartCreator.SortFactoryMethodPattern

Imports ChartCreator

Imports INavOptions
Imports VelneZa.ServerCommon
Imports VelneZa.RemoteObjs
Imports System.ServiceModel

Imports SIP.Contract.Namespace
Imports SIP.Serialize
Imports SIP.Serialize.SimpleSerializer


Imports SIPServerTreeWPF
Imports SIPFamilyChart
Imports SIPCitationTree

Partial Public Class FormMainOverView
    Inherits RentaRia.InavBaseForm

#Region "Members"


#End Region

#Region "Analyse - Top CPC"
    ''' <summary>
    ''' Top CPC anzeigen
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TopCpcToolStripMenuItemVisible_Click(sender As System.Object, e As System.EventArgs) Handles TopCPCToolStripMenuItemVisible.Click
        ' The four Top CPC handlers differ only in the EMenuAnalyseOption value they pass to
        ' ShowTopCpcAnalyse.
        Me.ShowTopCpcAnalyse(EMenuAnalyseOption.optVisible)
    End Sub

    ''' <summary>
    ''' Top CPC anzeigen (gelesen)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TopCpcToolStripMenuItemRead_Click(sender As System.Object, e As System.EventArgs) Handles TopCPCToolStripMenuItemRead.Click
        Me.ShowTopCpcAnalyse(EMenuAnalyseOption.optRead)
    End Sub

    ''' <summary>
    ''' Top CPC anzeigen (Not Releated)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TopCpcToolStripMenuItemNotRel_Click(sender As System.Object, e As System.EventArgs) Handles TopCPCToolStripMenuItemNotRel.Click
        Me.ShowTopCpcAnalyse(EMenuAnalyseOption.optNotRel)
    End Sub

    ''' <summary>
    ''' Top CPC anzeigen (ungelesen)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TopCpcToolStripMenuItemUnread_Click(sender As System.Object, e As System.EventArgs) Handles TopCPCToolStripMenuItemUnread.Click
        Me.ShowTopCpcAnalyse(EMenuAnalyseOption.optUnread)
    End Sub

#End Region

#Region "Analyse - API"

    Private Sub TopAppToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles TopAppToolStripMenuItem.Click
        ' The plain Top Applicants item asks for the automatic classification and the user-class
        ' item for the user classification; both go through OpenTopApplicants.
        Me.OpenTopApplicants(False)
    End Sub

    Private Sub TopAppUserClassToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles TopAppUserClassToolStripMenuItem.Click
        Me.OpenTopApplicants(True)
    End Sub

    ''' <summary>
    ''' Starts a Top Applicants analysis on the current server-side result table and keeps the
    ''' returned form in a field so other code, such as AusblendenOffenerFenster, can reach it
    ''' later.
    ''' </summary>
    Public Sub OpenTopApplicants(userClassification As Boolean)
        Try
            ' The chart-creator is created only once per form. Because it is the WithEvents source
            ' for topIpcAddToSearch, replacing it would stop that handler from firing for the old
            ' instance.
            If _analyse Is Nothing Then
                _analyse = New ChartCreator.ChartCreator_Itf()
            End If


            ' The global Analyse slot is filled only when empty, so an instance already stored
            ' there is kept and used for the calls below instead of _analyse.
            If MeGlob.Glob1.Analyse Is Nothing Then
                MeGlob.Glob1.Analyse = _analyse
            End If

            ' A serverTabId of 0 means there is no result table to analyse. The method leaves
            ' before the wait cursor is set, so no cursor reset is needed on this path.
            If MeGlob.Glob1.Search.serverTabId = 0 Then
                MsgBox("No valid SearchResult for Analyse", MsgBoxStyle.OkOnly + MsgBoxStyle.ApplicationModal + MsgBoxStyle.Critical, Application.ProductName)
                Exit Sub
            End If


            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Dim form As System.Windows.Forms.Form
            ' True selects the user-classification analysis and False the automatic one. Each
            ' result goes to its own field, so both forms can exist at the same time.
            If userClassification Then
                FormTopAppUserClass = MeGlob.Glob1.Analyse.StartTopApplicantUserClassification(MeGlob.Glob1.Search.serverTabId)
                form = FormTopAppUserClass
            Else
                FormTopAppAutoClass = MeGlob.Glob1.Analyse.StartTopApplicantAutomaticClassification(MeGlob.Glob1.Search.serverTabId)
                form = FormTopAppAutoClass
            End If

            Me.Cursor = System.Windows.Forms.Cursors.Default

            ' A form the user had minimized is brought back to normal size so the new result can
            ' be seen.
            If form.WindowState = FormWindowState.Minimized Then
                form.WindowState = FormWindowState.Normal
            End If
        Catch ex As System.Exception
            ' The cursor is reset here too, because an exception thrown by either Start call would
            ' skip the reset after the If block.
            Me.Cursor = System.Windows.Forms.Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.ApplicationModal + MsgBoxStyle.Critical)
        End Try
    End Sub


#End Region

#Region "Workflow"

    ''' <summary>
    ''' Bearbeitungsstände verwalten
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ManageProcessesToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ManageProcessesToolStripMenuItem.Click
        Try
            ' Each management dialog is modal: ShowDialog blocks until it closes, and any error
            ' from building or running it is shown as a critical message box.
            Dim ProcessOverviewDlg As New SIP.Core.Process.ProcessOverviewWindow()
            ProcessOverviewDlg.ShowDialog()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.ApplicationModal + MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Arbeitsabläufe verwalten
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ManageWorkFlowToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ManageWorkFlowToolStripMenuItem.Click
        Try
            Dim FlowOverviewDlg As New ActionItems.TaskFolderEventWindow()
            FlowOverviewDlg.ShowDialog()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.ApplicationModal + MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Automatische Stichworde verwalten
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ManageAutosearchToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ManageAutosearchToolStripMenuItem.Click
        Try
            Dim FlowOverviewDlg As New ActionItems.Windows.AutoSearchWindow()
            FlowOverviewDlg.ShowDialog()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.ApplicationModal + MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Projekte verwalten
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ManageProjectsToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ManageProjectsToolStripMenuItem.Click
        Try
            Dim ProjectsOverviewDlg As New SIP.Core.Projects.WindowProjectList()
            ProjectsOverviewDlg.ShowDialog()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.ApplicationModal + MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Patente dem Wiedervorlageordner zuweisen
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub AssignTasksToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AssignTasksToolStripMenuItem.Click
        Try
            ' Task assignment needs a result list. The assignment window is shown first and then
            ' given the document ids selected in this form.
            If IsResultAvailable Then
                MeGlob.Glob1.Process.ShowTaskAssign()
                MeGlob.Glob1.Process.SetSelPatents(Me.GetSelDocIds)
            Else
                MsgBox("Resultlist is empty or not available!", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, MainTitle)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.ApplicationModal + MsgBoxStyle.Critical)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Raised by the shared chart-creator when classes are chosen in an analysis. The flags choose
    ''' which classification schemes the classes are added for.
    ''' </summary>
    Private Sub topIpcAddToSearch(ipclst() As IPCSelect.IPCItem, eclaChk As Boolean, cpcChk As Boolean, icoChk As Boolean, ipcChk As Boolean, smrtChk As Boolean) Handles _analyse.AddIpcToSearch
        Try
            ' The search dialog is opened first when it is hidden, so the classes are added to a
            ' search form the user can see.
            If MeGlob.Glob1.Search.Visible = False Then
                MeGlob.Glob1.Search.OpenSearchDialog(False, Nothing, False)
            End If
            MeGlob.Glob1.Search.SearchObject.AddIPCSearch(ipclst, eclaChk, cpcChk, icoChk, ipcChk, smrtChk)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

#Region "Option Check processing"

    Private Sub LngDEToolStripMenuItem_Check(sender As System.Object, e As System.EventArgs) Handles LngDEToolStripMenuItem.Click
        Try
            ' The language is stored in the user settings. HasFullFamily compares it with "DE", so
            ' any other value gives English text there.
            INavOptions.InavUserIni.Instance.Language = "DE"
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub LngENToolStripMenuItem_Check(sender As System.Object, e As System.EventArgs) Handles LngENToolStripMenuItem.Click
        Try
            INavOptions.InavUserIni.Instance.Language = "EN"

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub AutoLoginToolStripMenuItem_Check(sender As System.Object, e As System.EventArgs) Handles AutoLoginToolStripMenuItem.Click
        Try
            ' Flips the stored auto-login setting: False becomes True and True becomes False.
            If INavOptions.InavUserIni.Instance.AutoLogin = False Then
                INavOptions.InavUserIni.Instance.AutoLogin = True
            Else
                INavOptions.InavUserIni.Instance.AutoLogin = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Returns whether the download list has full family data. When it does not, it tells the user
    ''' in the stored language and returns False, so callers can stop.
    ''' </summary>
    Private Function HasFullFamily() As Boolean
        If ctrlDwnldLst.HasFullFamily = False Then

            Dim Msg As String = ""

            If INavOptions.InavUserIni.Instance.Language = "DE" Then
                Msg = "Es liegen keine Informationen über Familienmitglieder vor." & vbCrLf & "Dies kommt z.B. Nummernsuche bei einer Nummernsuche vor."
            Else
                Msg = "There is no further information about family members. " & vbCrLf & "E.g. this happens if the result is based on a patent number search."
            End If

            MsgBox(Msg, MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
            Return False
        Else
            Return True
        End If

    End Function
    Private Sub SetToTopToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SetToTopToolStripMenuItem.Click

        Try
            ' Using disposes the dialog after it closes. The list is re-shown only when the dialog
            ' reports isOk, so a cancelled dialog leaves the list as it was.
            Using frm As New FormSetToTop
                frm.ShowDialog()
                If frm.isOk Then
                    Me.ReShowList()
                End If
            End Using
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub ShowHighlightingMenuToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ShowHighlightingMenuToolStripMenuItem.Click
        Try
            MeGlob.Glob1.Search.ShowHighlightingMenu()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Can be called from a worker thread. In that case it re-invokes itself on the UI thread
    ''' through Invoke, and only that second call touches the controls.
    ''' </summary>
    Sub OnRunStdSearch()
        If Me.InvokeRequired Then
            Me.Invoke(New DelegateWithoutArguments(AddressOf OnRunStdSearch))
        Else
            ShowWaitMessage()

            ' A new standard search resets the filter button to unchecked with Tag 0, so the next
            ' click on the button turns the filter on.
            Me.ToolStripButtonFilterOnOff.Checked = False
            Me.ToolStripButtonFilterOnOff.Tag = 0
        End If


    End Sub
    ''' <summary>
    ''' Does nothing until initDone is set. The image, the Tag (1 on, 0 off) and _bIsFilterEnabled
    ''' are changed together so they always agree after a call.
    ''' </summary>
    Private Sub EnableFilter(isEnabled As Boolean)
        If Me.initDone = True Then
            Try
                If isEnabled = True Then
                    Me.ToolStripButtonFilterOnOff.Image = My.Resources.Resources.Checked
                    Me.ToolStripButtonFilterOnOff.Tag = 1
                Else
                    Me.ToolStripButtonFilterOnOff.Image = My.Resources.Resources.Unchecked
                    Me.ToolStripButtonFilterOnOff.Tag = 0
                End If
                _bIsFilterEnabled = isEnabled

            Catch ex As System.Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub

    Private Sub ToolStripButtonFilterOnOff_Click(senderObj As System.Object, e As System.EventArgs) Handles ToolStripButtonFilterOnOff.Click
        Dim sender As System.Windows.Forms.ToolStripMenuItem = CType(senderObj, System.Windows.Forms.ToolStripMenuItem)

        Dim ischecked As Boolean

        ' The Tag holds the current state, and the click turns it over: 1 means on, so the click
        ' turns the filter off. A Tag of Nothing converts to 0, so the first click turns it on.
        If CType(Me.ToolStripButtonFilterOnOff.Tag, System.Int32) = 1 Then
            ischecked = False
        Else
            ischecked = True
        End If
        EnableFilter(ischecked)
        ' The list is refiltered right after the state change, so the filter button takes effect
        ' at once.
        FilterUpdateList()

    End Sub

    Private Sub ToolStripDropDownButtonFilter_DropDownItemClicked(senderObj As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStripDropDownButtonFilter.DropDownItemClicked
        Dim item As System.Windows.Forms.ToolStripMenuItem = CType(e.ClickedItem, System.Windows.Forms.ToolStripMenuItem)
        ' The new state is the opposite of the item's current check. Whether the check mark itself
        ' changes is left to ViewOrFilterButtonChecked and the code it calls.
        Dim ischecked As Boolean = Not item.Checked
        ViewOrFilterButtonChecked(item, ischecked)
    End Sub

    Private Sub ViewToolStripMenuItem_DropDownItemClicked(ByVal senderObj As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ViewToolStripMenuItem.DropDownItemClicked

        Try

            Dim item As System.Windows.Forms.ToolStripMenuItem = CType(e.ClickedItem, System.Windows.Forms.ToolStripMenuItem)
            Dim ischecked As Boolean = Not item.Checked
            ViewOrFilterButtonChecked(item, ischecked)
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' handles clicks in the additional columns
    ''' </summary>
    ''' <param name="senderObj"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ColumnToolStripMenuItem_DropDownItemClicked(ByVal senderObj As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ColumnsToolStripMenuItem.DropDownItemClicked

        ' Column items are named after their column index. The check is turned over here before
        ' the change is applied and stored.
        Dim item As System.Windows.Forms.ToolStripMenuItem = CType(e.ClickedItem, System.Windows.Forms.ToolStripMenuItem)
        Dim ischecked As Boolean = Not item.Checked
        item.Checked = ischecked
        AddResultListViewOption_AdditionalFields(item, ischecked)

    End Sub

    ''' <summary>
    ''' Shows or hides one extra result-list column and stores the choice in the server-side
    ''' "ColumnVisibleList" user options. For example, an item named "3" that becomes checked shows
    ''' column 3 and stores option 3 with value 1.
    ''' </summary>
    Private Sub AddResultListViewOption_AdditionalFields(ByVal sender As System.Windows.Forms.ToolStripMenuItem, ByVal NewCheckstate As Boolean)
        Try
            ' The name lookup makes sure the item belongs to the Columns dropdown. A name that is
            ' not a number makes Convert.ToInt32 throw, and the Catch shows that error.
            If Me.ColumnsToolStripMenuItem.DropDownItems.ContainsKey(sender.Name) Then
                Dim index As Int32 = Convert.ToInt32(sender.Name)
                Dim lstVisibleOpts As New VelneZa.ServerOptionList(VelneZa.ServerUserOptions.UserOptions, "ColumnVisibleList")

                Me.ctrlDwnldLst.SetColumnVisible(index, NewCheckstate)
                Dim optValue As Int32 = 0
                If NewCheckstate Then
                    optValue = 1
                End If
                lstVisibleOpts.AddOption(index, optValue)

                ' The open patent detail view has its family table refilled, so the column change
                ' also shows up there.
                If MeGlob.Glob1.PatentView.Visible Then
                    ' this patent is already visislbe, so fill the table with the current selection
                    MeGlob.Glob1.PatentView.UpdateFamilyTable(False)
                End If

            End If
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Turning the image viewer on also turns on one-per-family. The flag records whether that
    ''' option was already on, and turning the viewer off removes it only when the flag is False,
    ''' which restores the earlier state.
    ''' </summary>
    Private Sub Toogle_OnePerFam_ContextImageViewer(NewCheckstate As Boolean)
        If NewCheckstate Then
            ' On
            m_bIsResultList_OnePerFam = OptionEnabled(ResultListViewOptions.onePerFam)
            ' Example: one-per-family off, viewer turned on: the flag is False and the option is
            ' added. When the viewer is turned off, the flag is still False, so the option is
            ' removed again.
            If Not m_bIsResultList_OnePerFam Then
                AddResultListViewOption(ResultListViewOptions.onePerFam)
            End If
        Else
            ' Off
            If Not m_bIsResultList_OnePerFam Then
                RemResultListViewOption(ResultListViewOptions.onePerFam)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Maps the clicked menu item or toolbar button to one result-list option, adds or removes that
    ''' option, and then syncs the check marks, the filter button and the list.
    ''' </summary>
    Private Sub ViewOrFilterButtonChecked(sender As System.Windows.Forms.ToolStripMenuItem, NewCheckstate As Boolean)
        Try
            Dim resultListOption As ResultListViewOptions = ResultListViewOptions.none

            ' Items are matched by reference, so a menu item and its matching toolbar button, such
            ' as SetRead and ShowRead, lead to the same option.
            If sender Is ImageToolStripMenuItem Then
                resultListOption = ResultListViewOptions.image

            ElseIf sender Is ImageViewerToolStripMenuItem Then
                resultListOption = ResultListViewOptions.imageViewer
                ' The one-per-family change runs before the image-viewer option itself is added or
                ' removed.
                Toogle_OnePerFam_ContextImageViewer(NewCheckstate)

            ElseIf sender Is FamCmtToolStripMenuItem Then
                resultListOption = ResultListViewOptions.famcmt

            ElseIf sender Is AbstractToolStripMenuItem Then
                resultListOption = ResultListViewOptions.abstract

            ElseIf (sender Is SetReadToolStripMenuItem) Or (sender Is ToolStripButtonShowRead) Then
                resultListOption = ResultListViewOptions.showRead
            ElseIf (sender Is SetUnReadToolStripMenuItem) Or (sender Is ToolStripButtonShowUnRead) Then
                resultListOption = ResultListViewOptions.showUnRead
            ElseIf (sender Is SetNotRelToolStripMenuItem) Or (sender Is ToolStripButtonShowNotRel) Then
                resultListOption = ResultListViewOptions.showNotRel

            ElseIf sender Is OnePerFamToolStripMenuItem Then
                resultListOption = ResultListViewOptions.onePerFam

            ElseIf sender Is HighlightingToolStripMenuItem Then
                ' Highlighting is not a result-list option. This branch only switches highlighting
                ' and leaves resultListOption at its starting value of none.
                SetHighlightingEnabled(NewCheckstate)
            End If

            ' Only an option whose value is above zero is added or removed.
            If resultListOption > 0 Then
                If NewCheckstate = True Then
                    AddResultListViewOption(resultListOption)
                Else
                    RemResultListViewOption(resultListOption)
                End If
            End If

            ' SetViewChecks is called after the option change, so it sees the updated options.
            SetViewChecks()
            ' filter related
            If (resultListOption = ResultListViewOptions.showRead) Or (resultListOption = ResultListViewOptions.showUnRead) Or (resultListOption = ResultListViewOptions.showNotRel) Then
                Dim filterEnabled As Boolean = False

                ' The filter stays on while any of the three read-state options is on. Example:
                ' turning showRead off while showUnRead is still on keeps the filter enabled.
                filterEnabled = filterEnabled Or OptionEnabled(ResultListViewOptions.showRead)
                filterEnabled = filterEnabled Or OptionEnabled(ResultListViewOptions.showUnRead)
                filterEnabled = filterEnabled Or OptionEnabled(ResultListViewOptions.showNotRel)

                EnableFilter(filterEnabled)
            End If

            ' The list is refiltered for every click, including the highlighting item and
            ' unmatched items.
            FilterUpdateList()
        Catch ex As System.Exception
            System.Windows.MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Hides each open auxiliary window and sets its own m_...IsHidden flag, so the flags later
    ''' show exactly which windows this method hid. A window that was already invisible keeps its
    ''' flag False.
    ''' </summary>
    Private Sub AusblendenOffenerFenster()
        '# History Form
        If SearchHistory.Instance.HistoryForm IsNot Nothing Then
            If SearchHistory.Instance.HistoryForm.IsVisible Then
                SearchHistory.Instance.HistoryForm.Visibility = Windows.Visibility.Hidden
                m_HistoryFormIsHidden = True
            End If
        End If
        '# Folder Assign Form
        If Not FolderAssignForm Is Nothing Then
            If FolderAssignForm.IsVisible Then
                If Not m_FolderAssignIsHidden Then
                    FolderAssignForm.Visibility = Windows.Visibility.Hidden
                    m_FolderAssignIsHidden = True
                End If
            End If
        End If

        If Not FolderAdministrationForm Is Nothing Then
            If FolderAdministrationForm.IsVisible Then
                If Not m_FolderAdministrationIsHidden Then
                    FolderAdministrationForm.Visibility = Windows.Visibility.Hidden
                    m_FolderAdministrationIsHidden = True
                End If
            End If
        End If
        '# SearchDialog
        If MeGlob.Glob1.Search.IsSearchAreaDialogExisting Then

            If Not m_SearchDialogIsHidden Then
                If SearchArea.SearchAreaDialog.Default.Visible Then
                    SearchArea.SearchAreaDialog.Default.Visible = False
                    m_SearchDialogIsHidden = True
                End If
            End If
        End If
        '## SearchExplorer
        If MeGlob.Glob1.Search.ResearchOverview IsNot Nothing Then
            If Not (m_SearchExplorerIsHidden) Then
                If MeGlob.Glob1.Search.ResearchOverview.Visible Then
                    MeGlob.Glob1.Search.ResearchOverview.Visible = False
                    m_SearchExplorerIsHidden = True
                End If
            End If
        End If
        '### Clever search
        If Not MeGlob.Glob1.SemanticSrch Is Nothing Then
            If Not m_CleverSearchIsHidden Then
                If MeGlob.Glob1.SemanticSrch.Visible Then
                    MeGlob.Glob1.SemanticSrch.Visible = False
                    m_CleverSearchIsHidden = True
                End If
            End If
        End If
        '### ResultList
        If MeGlob.Glob1.m_FormResultSetOverview IsNot Nothing Then
            If Not (m_ResultsetIsHidden) Then
                If MeGlob.Glob1.m_FormResultSetOverview.Visible Then
                    MeGlob.Glob1.m_FormResultSetOverview.Visible = False
                    m_ResultsetIsHidden = True
                End If
            End If
        End If
        '##### Details
        If MeGlob.Glob1.PatentView IsNot Nothing Then
            If Not (m_DetailAnsichtIsHidden) Then
                If MeGlob.Glob1.PatentView.Visible Then
                    MeGlob.Glob1.PatentView.Visible = False
                    m_DetailAnsichtIsHidden = True
                End If
            End If
        End If

        If Me.ApplicantForm IsNot Nothing Then
            If Not m_ApplicantIsHidden Then
                If Me.ApplicantForm.Visible Then
                    Me.ApplicantForm.Visible = False
                    m_ApplicantIsHidden = True
                End If
            End If
        End If

        If Me.ApplicantRelation IsNot Nothing Then
            If Not m_ApplicantRelationIsHidden Then
                If Me.ApplicantRelation.Visible Then
                    Me.ApplicantRelation.Visible = False
                    m_ApplicantRelationIsHidden = True
                End If
            End If
        End If

        If (Not KeyWords.KeyWords_Itf.dlg Is Nothing) Then
            If Not m_WordCountIsHidden Then
                If KeyWords.KeyWords_Itf.dlg.Visible Then
                    KeyWords.KeyWords_Itf.dlg.Visible = False
                    m_WordCountIsHidden = True
                End If
            End If
        End If
        If Not CpcForm Is Nothing Then
            If Not m_TpcIsHidden Then
                If CpcForm.Visible Then
                    CpcForm.Visible = False
                    m_TpcIsHidden = True
                End If
            End If
        End If
        If Not IpcForm Is Nothing Then
            If Not m_IpcIsHidden Then
                If IpcForm.Visible Then
                    IpcForm.Visible = False
                    m_IpcIsHidden = True
                End If
            End If
        End If

        ' These are the two forms stored by OpenTopApplicants. Each has its own flag because both
        ' can be open at once.
        If Not Me.FormTopAppUserClass Is Nothing Then
            If Not Me.m_AppUserIsHidden Then
                If Me.FormTopAppUserClass.Visible Then
                    Me.FormTopAppUserClass.Visible = False
                    Me.m_AppUserIsHidden = True
                End If
            End If
        End If
        If Not Me.FormTopAppAutoClass Is Nothing Then
            If Not Me.m_AppAutoIsHidden Then
                If Me.FormTopAppAutoClass.Visible Then
                    Me.FormTopAppAutoClass.Visible = False
                    Me.m_AppAutoIsHidden = True
                End If
            End If
        End If

        If MeGlob.Glob1.FrmAnalyse IsNot Nothing Then
            If Not m_GrafAnlIsHidden Then
                If MeGlob.Glob1.FrmAnalyse.Visible Then
                    MeGlob.Glob1.FrmAnalyse.Visible = False
                    m_GrafAnlIsHidden = True
                End If
            End If

        End If

        ' The family chart, citation tree and comment history windows are each reached through a
        ' shared instance property and follow the same check-hide-flag pattern.
        If Not FormFamilyChart.FormFamilyChartInstance Is Nothing Then
            If Not m_FamilyDiagrammIsHidden Then
                If FormFamilyChart.FormFamilyChartInstance.Visible Then
                    FormFamilyChart.FormFamilyChartInstance.Visible = False
                    m_FamilyDiagrammIsHidden = True
                End If
            End If

        End If

        If Not frmShwTree.FormfrmShwTreeInstance Is Nothing Then
            If Not m_CitationTreeIsHidden Then
                If frmShwTree.FormfrmShwTreeInstance.Visible Then
                    frmShwTree.FormfrmShwTreeInstance.Visible = False
                    m_CitationTreeIsHidden = True
                End If
            End If

        End If

        If FormAllCommentHistory.Instance IsNot Nothing Then
            If Not m_CommentHistoryIsHidden Then
                If FormAllCommentHistory.Instance.Visible Then
                    FormAllCommentHistory.Instance.Visible = False
                    m_CommentHistoryIsHidden = True
                End If
            End If
        End If

        If MeGlob.Glob1.FrmExcelExport IsNot Nothing Then
            If Not m_ExcelExportIsHidden Then
                If MeGlob.Glob1.FrmExcelExport.Visible Then
                    MeGlob.Glob1.FrmExcelExport.Visible = False
                    m_ExcelExportIsHidden = True
                End If
            End If
        End If

        If MeGlob.Glob1.FrmWordExport IsNot Nothing Then
            If Not m_WordExportIsHidden Then
                If MeGlob.Glob1.FrmWordExport.Visible Then
                    MeGlob.Glob1.FrmWordExport.Visible = False
                    m_WordExportIsHidden = True
                End If
            End If
        End If

        ' The highlighting menu has no flag: it is always hidden at the end, whatever state it was
        ' in.
        MeGlob.Glob1.Search.HideHighlightingMenu()

    End Sub

End Class
