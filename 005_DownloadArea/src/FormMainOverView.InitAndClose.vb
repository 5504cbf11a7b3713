' Builds, translates and tears down the main overview form, and keeps its result-list view mode in
' step with a per-user server option. The constructor publishes the form through Glob1, relabels
' the controls from LngSelect resources and gives every supported tool strip item a regular-style
' font. Load binds the status bar, registers the keyboard shortcuts and starts a background
' thread; that thread loads column options and then posts the remaining UI setup back to the UI
' thread, which picks the start page and reopens the saved public segments. The image-viewer and
' one-per-family modes are flags in a mask stored under ViewSettingName, and adding or removing a
' flag also switches the visible control or the family mode. Closing asks for confirmation unless
' CloseWithoutAsking set the flag, then releases windows and temp files, uploads server data and
' waits for the init thread.
Imports System.ComponentModel
Imports System.Threading
Imports ApplicantClass2.ApplicantDisplay
Imports SearchArea.FamilyMember
Imports SearchArea.PatentMember
Imports System.Windows.Controls
Imports INavOptions.Extensions
Imports InavBasics
Imports FamilyView
Imports VelneZa
Imports SearchArea
Imports INavOptions
Imports System.Windows.Controls.DataVisualization.Charting
Imports ActionItems
Imports RentaRia
Imports SipTextSearch
Imports Shortcuts
Imports InExport
Imports SearchManager
Imports System.ServiceModel
Imports ApplicantClass2.ApplicantClassInTree
Imports WordExport
Imports UpdateExchange
Imports DownloadArea.Types
Imports Patent.PatentView
Imports SIPCitationTree
Imports SIPServerTreeWPF
Imports Common

Partial Public Class FormMainOverView
    Inherits RentaRia.InavBaseForm

    ''' <summary>
    ''' Builds one regular-style font from the form's own family and size and applies it to the
    ''' menu, toolbar and status bar. It then fixes the toolbar image scaling only while it still
    ''' equals 32x32. For example, if the open-research button image is 24x24, scaling becomes
    ''' 24x24; any other scaling size is left as it is.
    ''' </summary>
    Private Sub ImplementStyle()

        ' Regular style resets bold or italic set on individual items, while the family and size
        ' still follow the form.
        Dim FntReg = New System.Drawing.Font(Font.FontFamily, Font.Size, FontStyle.Regular)

        ImplementStyleSettings(Me.MenuStrip1.Items, FntReg)
        ImplementStyleSettings(Me.ToolStrip1.Items, FntReg)
        ImplementStyleSettings(Me.statBar.Items, FntReg)

        'ggf einen definierten Wert aus dem Syles beim Start vom User nehmen
        Dim ImageSize As New Size(32, 32)
        ' Size equality compares width and height, so only an exact 32x32 triggers the change; the
        ' button image must not be Nothing at this point.
        If Me.ToolStrip1.ImageScalingSize.Equals(ImageSize) Then

            Me.ToolStrip1.ImageScalingSize = Me.ToolStripButtonOpenResearch.Image.Size

        End If

    End Sub

    ''' <summary>
    ''' Walks one item collection and styles menu items, buttons, text boxes and status labels.
    ''' Other item types, such as drop-down buttons, split buttons and separators, get no font here,
    ''' and their drop-down children are not visited.
    ''' </summary>
    Private Sub ImplementStyleSettings(ByVal tsItems As ToolStripItemCollection, ByVal fnt As Font)
        For Each MenuItem As ToolStripItem In tsItems

            If TypeOf MenuItem Is ToolStripMenuItem Then
                Dim tsMenuItem As ToolStripMenuItem = DirectCast(MenuItem, ToolStripMenuItem)
                ImplementItemStyle(tsMenuItem, fnt)
                ' Recursing into DropDownItems styles submenus at any depth, not only the
                ' top-level entries.
                If tsMenuItem.HasDropDownItems Then
                    ImplementStyleSettings(tsMenuItem.DropDownItems, fnt)
                End If
            ElseIf TypeOf MenuItem Is ToolStripButton Then
                Dim tsBtnItem As ToolStripButton = DirectCast(MenuItem, ToolStripButton)
                ImplementItemStyle(tsBtnItem, fnt)
            ElseIf TypeOf MenuItem Is ToolStripTextBox Then
                Dim tsTextItem As ToolStripTextBox = DirectCast(MenuItem, ToolStripTextBox)
                ImplementItemStyle(tsTextItem, fnt)
            ElseIf TypeOf MenuItem Is ToolStripStatusLabel Then
                Dim lbl As ToolStripStatusLabel = DirectCast(MenuItem, ToolStripStatusLabel)
                ImplementItemStyle(lbl, fnt)

            End If
        Next
    End Sub

    ''' <summary>
    ''' Assigns the font only to the same four item types the caller checks, so any other item
    ''' passed in is left unchanged.
    ''' </summary>
    Private Sub ImplementItemStyle(ByVal item As ToolStripItem, fnt As Font)
        If TypeOf item Is ToolStripMenuItem Or TypeOf item Is ToolStripButton Or TypeOf item Is ToolStripTextBox Or TypeOf item Is ToolStripStatusLabel Then
            item.Font = fnt
        End If
    End Sub

    ''' <summary>Übersetzung der Meüpunkte direkt aus den Strings</summary>
    ''' <remarks>Umstellung als String Funktion wg Vistaproblem</remarks>
    Protected Sub TranslateMenu()
        ' Every text is read from the LngSelect resource properties when this runs, so calling it
        ' again relabels the form with whatever resource culture is current then.
        Me.colRank.HeaderText = LngSelect.My.Resources.strings.rank
        Me.colReadStat.HeaderText = LngSelect.My.Resources.strings.shortStatus
        Me.colReadStat.ToolTipText = LngSelect.My.Resources.strings.status
        Me.colDocCmt.HeaderText = LngSelect.My.Resources.strings.shortComment
        Me.colDocCmt.ToolTipText = LngSelect.My.Resources.strings.comment
        Me.colDocNo.HeaderText = LngSelect.My.Resources.strings.DocNo
        Me.colApp.HeaderText = LngSelect.My.Resources.strings.applicant
        Me.colInv.HeaderText = LngSelect.My.Resources.strings.inventor
        Me.colFamSgt.HeaderText = LngSelect.My.Resources.strings.assignmentDate
        Me.colFamSgtUsr.HeaderText = LngSelect.My.Resources.strings.username
        Me.colFiled.HeaderText = LngSelect.My.Resources.strings.filed
        Me.colPublished.HeaderText = LngSelect.My.Resources.strings.firstPublication
        Me.colGranted.HeaderText = LngSelect.My.Resources.strings.granted
        Me.colPrio.HeaderText = LngSelect.My.Resources.strings.priority

        Me.FileToolStripMenuItem.Text = LngSelect.My.Resources.strings.file
        Me.ExportAsToolStripMenuItem.Text = LngSelect.My.Resources.strings.export
        Me.DownloadCSVToolStripMenuItem.Text = LngSelect.My.Resources.strings.csvFile
        Me.ExcelExportToolStripMenuItem.Text = LngSelect.My.Resources.strings.excelExport
        Me.WordExportToolStripMenuItem.Text = LngSelect.My.Resources.strings.wordExport
        Me.PDFExportToolStripMenuItem.Text = LngSelect.My.Resources.strings.pdfExport

        Me.ClearToolStripMenuItem.Text = LngSelect.My.Resources.strings.clear

        Me.ChangePwdToolStripMenuItem.Text = LngSelect.My.Resources.strings.changePassword
        Me.ExitToolStripMenuItem.Text = LngSelect.My.Resources.strings.logOut

        Me.FolderToolStripMenuItem.Text = LngSelect.My.Resources.strings.folder
        Me.FolderSelectionAndAdministrationToolStripMenuItem.Text = LngSelect.My.Resources.strings.folderSelectionAdministration
        Me.FolderAssignmentToolStripMenuItem.Text = LngSelect.My.Resources.strings.assignToFolder

        Me.EditToolStripMenuItem.Text = LngSelect.My.Resources.strings.edit
        Me.SetReadToolStripMenuItem.Text = LngSelect.My.Resources.strings.markAsRead
        ' The same "selected" and "displayed" strings are reused under the read, unread and
        ' not-relevant submenus; the parent item supplies the context.
        Me.MarkReadToolStripMenuItem.Text = LngSelect.My.Resources.strings.selected
        Me.MarkAllReadToolStripMenuItem.Text = LngSelect.My.Resources.strings.displayed
        Me.SetUnReadToolStripMenuItem.Text = LngSelect.My.Resources.strings.markAsUnread
        Me.MarkUnReadToolStripMenuItem.Text = LngSelect.My.Resources.strings.selected
        Me.MarkAllUnreadToolStripMenuItem.Text = LngSelect.My.Resources.strings.displayed
        Me.SetNotRelToolStripMenuItem.Text = LngSelect.My.Resources.strings.markAsNotRelevant
        Me.MarkNotRelToolStripMenuItem.Text = LngSelect.My.Resources.strings.selected
        Me.MarkAllNotRelToolStripMenuItem.Text = LngSelect.My.Resources.strings.displayed
        Me.CopyMarkedToolStripMenuItem.Text = LngSelect.My.Resources.strings.copy
        Me.KopierenToolStripMenuItem.Text = LngSelect.My.Resources.strings.copy_all_items

        Me.ViewToolStripMenuItem.Text = LngSelect.My.Resources.strings.view
        Me.ImageViewerToolStripMenuItem.Text = LngSelect.My.Resources.strings.imager
        Me.ImageToolStripMenuItem.Text = LngSelect.My.Resources.strings.image
        Me.AbstractToolStripMenuItem.Text = LngSelect.My.Resources.strings.abstract
        Me.FamCmtToolStripMenuItem.Text = LngSelect.My.Resources.strings.corporateAbst
        Me.HighlightingToolStripMenuItem.Text = LngSelect.My.Resources.strings.highlighting
        Me.OnePerFamToolStripMenuItem.Text = LngSelect.My.Resources.strings.oneFamilyMember
        Me.ColumnsToolStripMenuItem.Text = LngSelect.My.Resources.strings.additionalFields

        Me.FindToolStripMenuItem.Text = LngSelect.My.Resources.strings.search
        Me.OpenResearchToolStripMenuItem.Text = LngSelect.My.Resources.strings.openSearch
        Me.ManageResearchToolStripMenuItem.Text = LngSelect.My.Resources.strings.manageSearch
        Me.PatentNumberToolStripMenuItem.Text = LngSelect.My.Resources.strings.patentNumber
        Me.CitationsToolStripMenuItem.Text = LngSelect.My.Resources.strings.citations
        Me.CleverSearchToolStripMenuItem.Text = LngSelect.My.Resources.strings.cleverSearch

        '>>GETTEXT
        Me.ResultToolStripMenuItem.Text = LngSelect.My.Resources.strings.ResultSet
        Me.NextToolStripMenuItem.Text = LngSelect.My.Resources.strings.Next

        ' These amounts are fixed, not translated, and match the labels given to the toolbar
        ' amount buttons further down.
        Me.Next50ToolStripMenuItem.Text = "+50"
        Me.Next500ToolStripMenuItem.Text = "+500"
        Me.Next5000ToolStripMenuItem.Text = "+5000"
        Me.NextCompleteToolStripMenuItem.Text = "+10000"

        Me.ResultSetToolStripMenuItem.Text = LngSelect.My.Resources.strings.manageResultSets
        Me.ResultSetSortOrderToolStripMenuItem.Text = LngSelect.My.Resources.strings.sortResultSet
        '<<GETTEXT

        Me.ExtrasToolStripMenuItem.Text = LngSelect.My.Resources.strings.tools
        Me.OptionsToolStripMenuItem.Text = LngSelect.My.Resources.strings.options
        Me.ShowPatentViewToolStripMenuItem.Text = LngSelect.My.Resources.strings.detailView
        Me.SetToTopToolStripMenuItem.Text = LngSelect.My.Resources.strings.setToTop
        Me.SearchHistoryToolStripMenuItem.Text = LngSelect.My.Resources.strings.history

        Me.ShowHighlightingMenuToolStripMenuItem.Text = LngSelect.My.Resources.strings.editHighlightingScheme
        Me.ApplicantGroupingToolStripMenuItem.Text = LngSelect.My.Resources.strings.applicantGrouping
        Me.ApplicantRelationToolStripMenuItem.Text = LngSelect.My.Resources.strings.applicantRelation
        Me.OpenKeyWordsToolStripMenuItem.Text = LngSelect.My.Resources.strings.wordStatistic

        Me.AnalyseToolStripMenuItem.Text = LngSelect.My.Resources.strings.analysis

        Me.TopIPCToolStripMenuItem.Text = LngSelect.My.Resources.strings.topIpc
        Me.TopIpcToolStripMenuItemAll.Text = LngSelect.My.Resources.strings.allFoundResults
        Me.TopIpcToolStripMenuItemSelected.Text = LngSelect.My.Resources.strings.selectedResults
        Me.TopIpcToolStripMenuItemVisible.Text = LngSelect.My.Resources.strings.displayedResults
        Me.TopIpcToolStripMenuItemRead.Text = LngSelect.My.Resources.strings.readResults
        Me.TopIpcToolStripMenuItemNotRel.Text = LngSelect.My.Resources.strings.notRelevantResults
        Me.TopIpcToolStripMenuItemUnread.Text = LngSelect.My.Resources.strings.unreadResults

        Me.TopCPCToolStripMenuItem.Text = LngSelect.My.Resources.strings.topCpc
        Me.TopCPCToolStripMenuItemAll.Text = LngSelect.My.Resources.strings.allFoundResults
        Me.TopCPCToolStripMenuItemSelected.Text = LngSelect.My.Resources.strings.selectedResults
        Me.TopCPCToolStripMenuItemVisible.Text = LngSelect.My.Resources.strings.displayedResults
        Me.TopCPCToolStripMenuItemRead.Text = LngSelect.My.Resources.strings.readResults
        Me.TopCPCToolStripMenuItemNotRel.Text = LngSelect.My.Resources.strings.notRelevantResults
        Me.TopCPCToolStripMenuItemUnread.Text = LngSelect.My.Resources.strings.unreadResults

        Me.TopAppToolStripMenuItem.Text = LngSelect.My.Resources.strings.topApplicantsAutoGrouping
        Me.TopAppUserClassToolStripMenuItem.Text = LngSelect.My.Resources.strings.topApplicantsManGrouping

        Me.GraphicalAnlToolStripMenuItem.Text = LngSelect.My.Resources.strings.graphicalAnalysis
        Me.GraphicalAnlToolStripMenuItemAll.Text = LngSelect.My.Resources.strings.allFoundResults
        Me.GraphicalAnlToolStripMenuItemSelected.Text = LngSelect.My.Resources.strings.selectedResults
        Me.GraphicalAnlToolStripMenuItemVisible.Text = LngSelect.My.Resources.strings.displayedResults
        Me.GraphicalAnlToolStripMenuItemRead.Text = LngSelect.My.Resources.strings.readResults
        Me.GraphicalAnlToolStripMenuItemNotRel.Text = LngSelect.My.Resources.strings.notRelevantResults
        Me.GraphicalAnlToolStripMenuItemUnread.Text = LngSelect.My.Resources.strings.unreadResults

        Me.AdministrationToolStripMenuItem.Text = LngSelect.My.Resources.strings.administration
        Me.ManageProjectsToolStripMenuItem.Text = LngSelect.My.Resources.strings.manageOrganisationUnits
        Me.ManageProcessesToolStripMenuItem.Text = LngSelect.My.Resources.strings.manageProcesses
        Me.AssignTasksToolStripMenuItem.Text = LngSelect.My.Resources.strings.assignEditTask
        Me.ManageWorkFlowToolStripMenuItem.Text = LngSelect.My.Resources.strings.manageWorkflow
        Me.ManageAutosearchToolStripMenuItem.Text = LngSelect.My.Resources.strings.manageAutoSearch
        Me.AutoLoginToolStripMenuItem.Text = LngSelect.My.Resources.strings.autologin

        Me.HelpDropdownToolStripMenu.Text = LngSelect.My.Resources.strings.help
        Me.AboutToolStripMenuItem.Text = LngSelect.My.Resources.strings.about
        ' Appends an ellipsis only when the translated text lacks a trailing dot. For example,
        ' "About" becomes "About...", while "About..." is left as it is.
        If Not Me.AboutToolStripMenuItem.Text.EndsWith(".") Then
            Me.AboutToolStripMenuItem.Text &= "..."
        End If

        Me.HelpToolStripMenuItem.Text = LngSelect.My.Resources.strings.onlineHelp
        Me.ChangeLogToolStripMenuItem.Text = LngSelect.My.Resources.strings.changeLog
        ' Fixed text, not taken from the resources, so it reads the same in every language.
        Me.Check4UpdateToolStripMenuItem.Text = "Update..."

        Me.LanguageToolStripMenuItem.Text = LngSelect.My.Resources.strings.language
        Me.LngDEToolStripMenuItem.Text = LngSelect.My.Resources.strings.german
        Me.LngENToolStripMenuItem.Text = LngSelect.My.Resources.strings.english

        Me.ToolStripButtonOpenResearch.Text = LngSelect.My.Resources.strings.search
        Me.ToolStripTextBoxPatentNumber.Text = LngSelect.My.Resources.strings.patentNumber
        Me.ToolStripButtonOpenPatentNumber.ToolTipText = LngSelect.My.Resources.strings.searchPatent
        Me.ToolStripButtonDlgSearchPatentNumber.ToolTipText = LngSelect.My.Resources.strings.dialogSearchPatentnumber
        Me.ToolStripButtonCitations.Text = LngSelect.My.Resources.strings.citations
        Me.ToolStripButtonSearchHistory.Text = LngSelect.My.Resources.strings.history

        Me.ToolStripButtonSearchMoreSwitch.Text = LngSelect.My.Resources.strings.load
        Me.ToolStripButtonMoreAmount1.Text = "+50"
        Me.ToolStripButtonMoreAmount2.Text = "+500"
        Me.ToolStripButtonMoreAmount3.Text = "+5000"
        Me.ToolStripButtonMoreComplete.Text = "+10000"

        ' Runs after the amount buttons have received their fixed labels, so whatever it writes is
        ' not overwritten by them in this method.
        DisplayHowManyMoreText()

        Me.ToolStripButtonFilterOnOff.Text = LngSelect.My.Resources.strings.filter
        Me.ToolStripButtonShowUnRead.Text = LngSelect.My.Resources.strings.unread
        Me.ToolStripButtonShowRead.Text = LngSelect.My.Resources.strings.read
        Me.ToolStripButtonShowNotRel.Text = LngSelect.My.Resources.strings.notRelevant
        Me.ToolStripButtonAutoPageEventSwitch.Text = LngSelect.My.Resources.strings.page
        Me.ToolStripButtonAutoPageEventSwitch.ToolTipText = LngSelect.My.Resources.strings.autoPage
        Me.ToolStripDropDownButtonAutoPageEvent.ToolTipText = LngSelect.My.Resources.strings.autoPage

        ' Each interval entry fills the autoPageEverySeconds pattern with the seconds that
        ' GetAutoPageTimingSec returns for its enum value. For example, a pattern such as "every
        ' {0} s" and a timing of 5 would give "every 5 s".
        Me.ToolStripMenuItemAutoPageTimerInterval1.Text = String.Format(LngSelect.My.Resources.strings.autoPageEverySeconds, Me.GetAutoPageTimingSec(EnumAvailableAutoPageTimings.eAvailableTimingDefault))
        Me.ToolStripMenuItemAutoPageTimerInterval2.Text = String.Format(LngSelect.My.Resources.strings.autoPageEverySeconds, Me.GetAutoPageTimingSec(EnumAvailableAutoPageTimings.eAvailableTimingInterval2))
        Me.ToolStripMenuItemAutoPageTimerInterval3.Text = String.Format(LngSelect.My.Resources.strings.autoPageEverySeconds, Me.GetAutoPageTimingSec(EnumAvailableAutoPageTimings.eAvailableTimingInterval3))
        Me.ToolStripMenuItemAutoPageTimerInterval4.Text = String.Format(LngSelect.My.Resources.strings.autoPageEverySeconds, Me.GetAutoPageTimingSec(EnumAvailableAutoPageTimings.eAvailableTimingInterval4))
        ' Runs after the four interval entries are labelled.
        Me.DisplaySecondsAutoPageEvent()

        Me.ToolStripButtonFolderSelectionAndAdministration.ToolTipText = LngSelect.My.Resources.strings.folderSelectionAdministration
        Me.ToolStripButtonFolderAssignment.ToolTipText = LngSelect.My.Resources.strings.assignToFolder

        Me.ToolStripButtonShowDlgHighlighting.ToolTipText = LngSelect.My.Resources.strings.editHighlightingScheme
        Me.ToolStripButtonApplicantGrouping.Text = LngSelect.My.Resources.strings.applicantGrouping
        Me.ToolStripButtonOpenKeyWords.Text = LngSelect.My.Resources.strings.wordStatistic
        Me.ToolStripButtonCleverSearch.Text = LngSelect.My.Resources.strings.cleverSearch
        Me.ToolStripButtonDashBoard.Text = LngSelect.My.Resources.strings.dashboard


        ' Both status labels get a colon appended to the translated word, for example "Loaded:".
        Me.lblLoaded.Text = LngSelect.My.Resources.strings.loaded & ":"
        Me.lblResult.Text = LngSelect.My.Resources.strings.result & ":"

        Me.ToolStripButtonExitImager.Text = LngSelect.My.Resources.strings.closeImager

        'skalierung der Anzhlenfelder iom untereren Bereich. colWidths are set in designer
        Me.lblStat.Width = 250
        ' Status bar label widths are fixed pixel values here; the grid column widths come from
        ' the designer instead.
        Me.lblTarDb.Width = 4
        Me.lblResult.Width = 84
        Me.lblLoaded.Width = 95
        Me.lblShown.Width = 90
        Me.lblSelected.Width = 110
        ' RefreshStatus runs only when IsResultAvailable is true, so relabelling before any search
        ' has loaded skips the status refresh.
        Me.Text = MainTitle
        If Me.IsResultAvailable Then
            RefreshStatus()
        End If


    End Sub

    ''' <summary>Returns the document id of the given member familyr.</summary>
    ''' <param name="memId">[in] Member familiy id.</param>
    ''' <returns>Document id.</returns>
    ''' <remarks>If the member family can not be found or no suitable search results are available, 0 is returned.</remarks>
    Friend Function GetDocId(ByVal memId As Integer) As Integer
        Dim nDocId As Integer

        ' A missing result and an unsuccessful one are handled the same way and both give 0.
        If m_result Is Nothing OrElse Not m_result.Success Then
            nDocId = 0

        Else
            Dim mem As PatentMember = Nothing
            ' TryGetValue avoids an exception for an unknown id. For example, a memId of 17 that
            ' is not in MemberList leaves nDocId at 0.
            If Me.m_result.MemberList.TryGetValue(memId, mem) Then
                nDocId = mem.DocId
            Else
                nDocId = 0
            End If

        End If

        Return nDocId
    End Function

    Public Sub New()
        ' The global reference is set as the very first step, so it is already in place while
        ' InitializeComponent and the translate and style calls run.
        Glob1.FormOverView = Me

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        '_____ Hide Zoom Controls, not yet functional
        Me.ToolStripButtonZoomUp.Visible = False
        Me.ToolStripButtonZoomDown.Visible = False

        ' Both calls write to controls created by InitializeComponent, so they must come after it;
        ' ImplementStyle also reads the open-research button image.
        TranslateMenu()
        ImplementStyle()


        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        AddHandler CUpdatePreparator.AppClose, AddressOf Me.AppClose
    End Sub

#Region "Init und Close"

    ''' <summary>
    ''' Closes the form without asking the user.
    ''' </summary>
    Public Sub CloseWithoutAsking()
        ' The flag makes the FormClosing handler skip the confirmation dialog; that handler clears
        ' it again once the close has gone through.
        m_bCloseWithoutAsking = True
        ' A one-time auto login is set only when permanent auto login is off and the SvePw option
        ' is on.
        If Not InavUserIni.Instance.AutoLogin And INavOptions.ExtendedInterface.Default.SvePw Then InavUserIni.Instance.OneTimeAutoLogin = True
        Me.Close()
    End Sub




    '''<summary>Dulde a Close form Button, and ensure to force resp. warn at dirty status</summary>
    Private Sub FormMainOverView_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' AndAlso keeps the message box from showing when the flag is set. Answering No cancels
        ' the close, and none of the cleanup below runs.
        If Not m_bCloseWithoutAsking AndAlso (MsgBox(LngSelect.My.Resources.strings.doYouReallyWantToClose, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, MainTitle) = MsgBoxResult.No) Then
            e.Cancel = True

        Else
            ' Cleanup order: delete the temp directory, abort the current work, hide the open
            ' windows, close the highlighting menu and the pool windows, upload server data, then
            ' stop the timer before waiting on the init thread.
            Dim td As New TempDirectory
            td.DeleteDirectory()

            Me.Abort()
            AusblendenOffenerFenster()
            Glob1.Search.HideHighlightingMenu()
            Glob1.PubSgtPool.CloseAllWindows()
            Glob1.Server.UploadServerData()
            Me.StopAutoPageTimer()
            ' The init thread only posts its UI work with BeginInvoke and does not wait for it, so
            ' joining here on the UI thread waits only for the column-option loading. The wait
            ' cursor shows while the join blocks.
            If th_initAsync IsNot Nothing AndAlso th_initAsync.IsAlive Then
                Cursor.Current = Cursors.WaitCursor
                th_initAsync.Join()
                Cursor.Current = Cursors.Arrow
            End If


            ' Clears the analysis reference and resets the flag, so a later close asks for
            ' confirmation again.
            Glob1.FrmAnalyse = Nothing
            m_bCloseWithoutAsking = False

        End If

    End Sub

    ''' <summary>
    ''' Initialization after login.
    ''' </summary>
    Private Sub FormMainOverView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The status viewer is bound to the status bar before InitForm runs.
        StatusViewer.Instance.Init(Me.statBar)
        ' When InitForm returns False, no shortcuts are registered, no init thread starts and
        ' initDone stays unset.
        If InitForm() Then
            Me.InitKeyEvents()
            ' Load runs on the UI thread, so this Invoke runs the delegate at once, before the
            ' background thread starts.
            Me.Invoke(New MethodInvoker(Sub()
                                            AssignPatentViewKeyInput()
                                        End Sub))
            ' Load returns while the rest is still running. initDone is set here, but guiInitDone,
            ' which FormInitDone reports, is set only later by the UI-thread part.
            Me.InitRestAsync()
            Me.lblSelected.Visible = False
            Me.initDone = True
        End If
    End Sub

    Private Sub AssignPatentViewKeyInput()

        ' Hands this form's KeyInput to the patent view and the big-figure form.
        Glob1.PatentView.KeyInput = MyBase.KeyInput
        Glob1.FormBigFig.KeyInput = MyBase.KeyInput

    End Sub

    ''' <summary>
    ''' Becomes True only after the UI-thread part of the async init reaches the end of its
    ''' start-page setup. It stays False if that part throws first.
    ''' </summary>
    Public ReadOnly Property FormInitDone As Boolean
        Get
            Return guiInitDone
        End Get
    End Property
    Private Sub InitRestAsync()
        ' The thread is kept in a field so FormClosing can join it; each call replaces the stored
        ' thread.
        th_initAsync = New Thread(AddressOf THREAD_InitRestAsync)
        th_initAsync.Name = "InitRestAsync"
        th_initAsync.Start()

    End Sub

    Private Sub THREAD_InitRestAsync()
        ' Runs on the background thread, then BeginInvoke queues the UI part and returns without
        ' waiting for it.
        InitColumnOptions()

        BeginInvoke(New MethodInvoker(Sub()
                                          INVOKE_InitRestAsync()
                                      End Sub))


    End Sub

    ''' <summary>
    ''' The default key under which the view option mask is stored in the user options.
    ''' </summary>
    Private meViewSettingName As String = "OverallViewShowSetting"

    'This property intent to becoeme more importent when different views can easility be used
    Public Property ViewSettingName As String
        Get
            Return meViewSettingName
        End Get
        Set(value As String)
            meViewSettingName = value
        End Set
    End Property

    ''' <summary>
    ''' Clears the flag in the stored mask only if all its bits are set. For example, removing
    ''' imageViewer from imageViewer|onePerFam leaves onePerFam. The mode side effects below run
    ''' whether or not the flag was set.
    ''' </summary>
    Public Sub RemResultListViewOption(inOption As ResultListViewOptions)
        ' The check avoids a needless setter call, because each write stores the option and
        ' triggers UpdateView.
        If (ResultListViewMask And inOption) = inOption Then
            ResultListViewMask = ResultListViewMask And Not inOption

        End If

        ' Runs even when the flag was already clear; the startup code relies on this to force the
        ' list view.
        If (inOption And ResultListViewOptions.imageViewer) = ResultListViewOptions.imageViewer Then
            Me.imageViewerHost.Visible = False
            Me.ctrlDwnldLst.Visible = True
            If m_result IsNot Nothing Then
                Me.ctrlDwnldLst.ShowResult(m_result, True)
            End If
            UpdateMenu(False)
            WiederEinblenden_OffenerFenster()
        End If

        If (inOption And ResultListViewOptions.onePerFam) = ResultListViewOptions.onePerFam Then
            SetOnePerFam(False)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when every bit of inOption is set in the mask, so a combined value needs
    ''' all of its flags.
    ''' </summary>
    Public Function OptionEnabled(inOption As ResultListViewOptions) As Boolean
        Dim meRetVal As Boolean = False
        If (ResultListViewMask And inOption) = inOption Then meRetVal = True
        Return meRetVal
    End Function

    ''' <summary>
    ''' Read from the user options on every access, with no local cache. While Glob1.Server is
    ''' Nothing, the getter reports none, but the setter still writes.
    ''' </summary>
    Private Property ResultListViewMask As ResultListViewOptions
        Get
            If Glob1.Server IsNot Nothing Then
                Return CType(VelneZa.ServerUserOptions.UserOptions.GetValNum(ViewSettingName, 1525, True), ResultListViewOptions)
            Else
                Return ResultListViewOptions.none
            End If
        End Get
        Set(value As ResultListViewOptions)
            ' Every write stores the mask as an Int32 under ViewSettingName and then calls
            ' UpdateView.
            VelneZa.ServerUserOptions.UserOptions.ValNum(ViewSettingName) = Convert.ToInt32(value)
            UpdateView()
        End Set
    End Property

    Public ReadOnly Property SelectedPatentCount As Integer
        Get
            ' The count comes from whichever control is active: the image viewer's selected
            ' document ids or the list's selected rows.
            If ImageViewerIsActive Then
                Return imViewer.DataContextVM.GetSelDocIdsInt().Count
            Else
                Return ctrlDwnldLst.SelectedRows.Count
            End If
        End Get

    End Property

    ''' <summary>
    ''' ORs the flag into the stored mask and writes only if the value changes. The side effects
    ''' below run in either case.
    ''' </summary>
    Public Sub AddResultListViewOption(inOption As ResultListViewOptions)
        Dim meTotOption As ResultListViewOptions = ResultListViewMask Or inOption
        If Not ResultListViewMask = meTotOption Then
            ResultListViewMask = ResultListViewMask Or inOption
        End If
        If (inOption And ResultListViewOptions.imageViewer) = ResultListViewOptions.imageViewer Then
            ' The image viewer is created only the first time it is needed.
            If imViewer Is Nothing Then InitImageViewer()
            Me.ctrlDwnldLst.Visible = False
            Me.imageViewerHost.Visible = True
            If m_result IsNot Nothing Then
                Me.imViewer.ShowResult(m_result, True)
            End If
            AusblendenOffenerFenster()
            UpdateMenu(True)
        End If

        If (inOption And ResultListViewOptions.onePerFam) = ResultListViewOptions.onePerFam Then
            SetOnePerFam(True)
        End If
    End Sub


    ''' <summary>... called by BeginInvoke: it is possible to call BeginInvoke from a thread but you have to ensure that whatever code you then call doesn't touch the form controls. Basically if you are going to manipulate the form, specifically visuals, something tagged for the UI thread, BeginInvoke and Invoke must be touched by this thread and with easy work around with the Delegates you just described, then make a a sub that actually implements the code as it usually resides in the form control manipulations and just call an invoke method.</summary>
    Private Sub INVOKE_InitRestAsync()

        Try
            ' Runs on the UI thread. It forces the list view through RemResultListViewOption, then
            ' chooses the start page and reopens the saved segments.
            UpdateTitle()
            SetViewChecks()
            Me.EnableFilter(False)
            Me.ctrlDwnldLst.InitView()
            RemResultListViewOption(ResultListViewOptions.imageViewer)

            ' InitStartPage gets True when the process service is active or no default segment
            ' exists, and False only when a default segment exists without the process service.
            If User.Login.ActiveUser.IsProcessServiceActive Then

                InitStartPage(True)
            Else
                If SegmentModel.DefaultSegment Is Nothing Then
                    InitStartPage(True)
                Else
                    InitStartPage(False)
                End If
            End If

            ' Set before ShowPublicSegmentForms, so an exception in that call still leaves
            ' guiInitDone True.
            guiInitDone = True
            'show the (last) seleccted public segment, when it is loaded. 
            ShowPublicSegmentForms()
        Catch ex As Exception
            ' Errors are shown in a critical message box and not rethrown, so the form stays open.
            MsgBox("Error in function INVOKE_InitRestAsync: " & ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub ShowPublicSegmentForms()
        ' Each entry read from "ShowTreeViewLst" holds a segment id in Val1 and a flag in Val2. A
        ' flag of 1 opens the assignment view for that id; any other value calls
        ' ShowPublicSegments(0, 0), which ignores the id.
        Dim listOfOpenPublicSegments = New ServerOptionList(VelneZa.ServerUserOptions.UserOptions, "ShowTreeViewLst").GetOptionList()
        For Each segmenrPair As ServerOptionList.SvrOpt In listOfOpenPublicSegments
            Dim SegmentId = segmenrPair.Val1
            If segmenrPair.Val2 = 1 Then
                ShowPublicSegmentsAssign(0, SegmentId)
            Else
                ShowPublicSegments(0, 0)
            End If
        Next segmenrPair


        ' The default segment is handled only when one exists and the process service is not
        ' active.
        If SegmentModel.DefaultSegment IsNot Nothing AndAlso Not User.Login.ActiveUser.IsProcessServiceActive Then

            ' With saved entries, the pool first tries to select the default segment, and its
            ' patents are loaded only when that selection returns False. With no entries,
            ' LoadDefaultPubSgt opens it instead.
            If listOfOpenPublicSegments.Count > 0 Then


                'if the Segment is not yet loaded 'SelectStandardSegment returns false if the poject is not loaded

                If Not Glob1.PubSgtPool.SelectStandardSegment(SegmentModel.DefaultSegment.Id) Then

                    'load the patent
                    Me.LoadPublicSegmentPatents(SegmentModel.DefaultSegment)

                End If

            Else

                'if the public segment is not open (eg first session of the user,...
                LoadDefaultPubSgt()
            End If
        End If

    End Sub

    Private Sub InitKeyEvents()
        ' Shortcuts
        KeyInput.Clear()
        ' Reloads the shortcut list from the user's "Shortcuts" option and registers each key
        ' combination.
        ShortcutList.DefaultList.FromXml(VelneZa.ServerUserOptions.UserOptions.ValClob("Shortcuts"))
        For Each shortcut As Shortcuts.Shortcut In ShortcutList.DefaultList
            AddKeyCombination(shortcut.KeyData)
        Next shortcut
    End Sub

    ''' <summary>
    ''' Re-registers from the in-memory DefaultList without reloading it from the user options.
    ''' </summary>
    Private Sub ChangeKeyEvents()
        ' Shortcuts
        KeyInput.Clear()
        For Each shortcut As Shortcuts.Shortcut In ShortcutList.DefaultList
            AddKeyCombination(shortcut.KeyData)
        Next shortcut
    End Sub

    ''' <summary>
    ''' Any pressed combination stops the auto-page timer, even if no shortcut matches it. Every
    ''' shortcut with equal KeyData runs, so duplicate bindings execute each action in list order.
    ''' </summary>
    Public Sub InputKeycombination(ByVal k As Keys) Handles MyBase.KeyCombinationPressed
        StopAutoPageTimer()
        For Each shortcut As Shortcuts.Shortcut In ShortcutList.DefaultList
            If k = shortcut.KeyData Then
                ExecuteShortcutAction(shortcut.ShortCutType)
            End If
        Next shortcut
    End Sub


#End Region

End Class
