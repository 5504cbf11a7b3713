' Routes the main form's result operations to one of two views: the tile viewer imViewer inside
' imageViewerHost when the imageViewer bit is set in the view options, otherwise the list control
' ctrlDwnldLst. ImageViewerIsActive rereads that option on each call, so changing the option
' redirects all later calls. The tile viewer is built lazily by UpdateView or ShowResult, and
' ShowResult keeps the current result in m_result for UpdateView and SetMemStat. Some list-only
' operations throw, do nothing or return a fixed value while the viewer is active. The remaining
' handlers wire menu and toolbar items to dialogs, help, the update check and view and column
' settings.
Option Strict On

Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Forms.Integration
Imports Common
Imports Common.Controls
Imports INavOptions
Imports InavBasics.My.Resources
Imports RentaRia
Imports SearchArea
Imports SearchManager
Imports VelneZa
Imports VelneZa.AdditionalFieldList
Imports VelneZa.ServerOptionList
Imports VelneZa.SipPatentMember
Imports VelneZa.UserData
Imports UpdateExchange
Imports UserObject


Partial Public Class FormMainOverView
    Inherits RentaRia.InavBaseForm

    Private Sub ApplicantRelationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ApplicantRelationToolStripMenuItem.Click
        ' Keeps the opened dialog, or Nothing when OpenApplicantRelation could not create or show
        ' it.
        ApplicantRelation = OpenApplicantRelation()
    End Sub

    ''' <summary>
    ''' Shows the applicant dialog modelessly and returns at once; any exception is reported in a
    ''' message box and turns into a Nothing result, so callers must handle Nothing.
    ''' </summary>
    Function OpenApplicantRelation() As ApplicantClass2.SelectSipStdDialog

        Try
            Dim selectDialog = New ApplicantClass2.SelectSipStdDialog With {
                .AddToSearch = New AddApplicantToSearch}

            selectDialog.Show()
            Return selectDialog
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return Nothing
    End Function

    Sub Abort()
        If ImageViewerIsActive Then
            imViewer.Abort()
        Else
            ctrlDwnldLst.Abort()
        End If
    End Sub


    ''' <summary>
    ''' Stays Nothing until InitImageViewer runs; ShowResult uses its InvokeRequired to decide
    ''' whether the viewer call must be marshalled to the UI thread.
    ''' </summary>
    Public WithEvents imageViewerHost As ElementHost


    Sub ShowWaitMessage()
        If ImageViewerIsActive Then
            imViewer.ShowWaitMessage()
        Else
            ctrlDwnldLst.ShowWaitMessage()
        End If
    End Sub


    Sub ShowErrorMessage(message As String)
        If ImageViewerIsActive Then
            imViewer.ShowErrorMessage(message)
        Else
            ctrlDwnldLst.ShowErrorMessage(message)
        End If
    End Sub


    Public Function GetSelDocIdsInt() As Integer()

        If ImageViewerIsActive Then
            Return imViewer.GetSelDocIdsInt()
        End If
        Return ctrlDwnldLst.GetSelDocIdsInt()
    End Function


    Function GetSelFamIds() As Integer()
        If ImageViewerIsActive Then
            Return imViewer.GetSelFamIds()
        End If
        Return ctrlDwnldLst.GetSelFamIds()
    End Function


    Sub RunSearchMore(ByVal eSearchMoreIndex As SearchManager.EnumSearchMoreIndex)
        If ImageViewerIsActive Then
            imViewer.RunSearchMore(eSearchMoreIndex)
            Return
        End If
        ctrlDwnldLst.RunSearchMore(eSearchMoreIndex)
    End Sub


    Sub Clear()
        If ImageViewerIsActive Then
            imViewer.Clear()
        Else
            ctrlDwnldLst.Clear()
        End If
    End Sub


    Sub ReShowList()
        If ImageViewerIsActive Then
            imViewer.ReShowList()
        Else
            ctrlDwnldLst.ReShowList()
        End If
    End Sub


    Sub UpdateView()
        If ImageViewerIsActive Then
            ' A viewer that does not exist yet has nothing to update, so it is built and filled
            ' from the stored m_result with the lists cleared.
            If imViewer Is Nothing Then
                InitImageViewer()
                imViewer.ShowResult(m_result, True)
            Else
                imViewer.UpdateView()
            End If
        Else
            ctrlDwnldLst.UpdateView()
        End If
    End Sub


    Private Sub SetOnePerFam(newCheckstate As Boolean)
        ' Turning one-per-family off calls HasFullFamily before the new state reaches the active
        ' view; turning it on skips that call.
        If newCheckstate = False Then
            HasFullFamily()
        End If
        If ImageViewerIsActive Then
            imViewer.SetOnePerFam(newCheckstate)
        Else
            ctrlDwnldLst.SetOnePerFam(newCheckstate)
        End If
    End Sub

    Public Function GetMemIds() As Integer()
        If ImageViewerIsActive Then
            Return imViewer.GetMemIds()
        End If
        Return ctrlDwnldLst.GetMemIds()
    End Function


    Function SubTextSelectionEquals(inText As String) As Boolean
        If ImageViewerIsActive Then
            ' While the viewer is active this always reports False, without asking the viewer.
            Return False
        End If
        Return ctrlDwnldLst.SubTextSelectionEquals(inText)
    End Function


    Public Sub SelectNext()
        If ImageViewerIsActive Then
            imViewer.SelectNext()
        Else
            ctrlDwnldLst.SelectNext()
        End If
    End Sub

    Public Function GetVisibleMemIds() As Integer()
        If ImageViewerIsActive Then
            Return imViewer.GetVisibleMemIds()
        End If
        Return ctrlDwnldLst.GetVisibleMemIds()
    End Function


    Public Function GetReadMemIds() As Integer()
        If ImageViewerIsActive Then
            Return imViewer.GetReadMemIds()
        End If
        Return ctrlDwnldLst.GetReadMemIds()
    End Function


    Public Function GetSelDocIds() As Integer()
        If ImageViewerIsActive Then
            Return imViewer.GetSelDocIds()
        End If
        Return ctrlDwnldLst.GetSelDocIds()
    End Function

    Sub PerformSort()
        If ImageViewerIsActive Then
            imViewer.PerformSort()
        Else
            ctrlDwnldLst.PerformSort()
        End If
    End Sub

    Friend Sub UpdateDocCmt()
        If ImageViewerIsActive Then
            imViewer.UpdateDocCmt()
        Else
            ctrlDwnldLst.UpdateDocCmt()
        End If
    End Sub

    Friend Sub UpdateTaskStat()
        If ImageViewerIsActive Then
            imViewer.UpdateTaskStat()
        Else
            ctrlDwnldLst.UpdateTaskStat()
        End If
    End Sub

    Friend Sub SetMemStatColVisible(v As Boolean)
        If ImageViewerIsActive Then
            imViewer.SetMemStatColVisible(v)
        Else
            ctrlDwnldLst.SetMemStatColVisible(v)
        End If
    End Sub

    Friend Sub InitTaskStatColumns()
        If ImageViewerIsActive Then
            imViewer.InitTaskStatColumns()
        Else
            ctrlDwnldLst.InitTaskStatColumns()
        End If
    End Sub

    Public ReadOnly Property IsResultAvailable As Boolean
        Get
            If ImageViewerIsActive Then
                Return imViewer.IsResultAvailable
            End If
            Return ctrlDwnldLst.IsResultAvailable()
        End Get
    End Property

    Public Sub StartDownloadData(visible As SipResultList.DownloadMemberDataOptions)
        If ImageViewerIsActive Then
            imViewer.StartDownloadData(visible)
        Else
            ctrlDwnldLst.StartDownloadData(visible)
        End If
    End Sub


    Sub ShowResult(searchResult As SearchResult, inClearLists As Boolean)
        ' Stored before dispatching, so a viewer created later by UpdateView and the status
        ' updates in SetMemStat work on this result.
        Me.m_result = searchResult
        If ImageViewerIsActive Then
            If imViewer Is Nothing Then
                InitImageViewer()
            End If
            ' The call may come from a worker thread; only the tile viewer branch is marshalled,
            ' and the list call below runs on the calling thread.
            If imageViewerHost.InvokeRequired = True Then
                imageViewerHost.Invoke(Sub() imViewer.ShowResult(searchResult, inClearLists))
            Else
                imViewer.ShowResult(searchResult, inClearLists)
            End If
        Else
            ctrlDwnldLst.ShowResult(searchResult, inClearLists)
        End If
    End Sub


    Public ReadOnly Property PatentCount As Integer
        Get
            If ImageViewerIsActive Then
                Return imViewer.PatentCount
            End If
            Return ctrlDwnldLst.PatentCount
        End Get
    End Property


    ''' <summary>
    ''' List-only: callers must check ImageViewerIsActive first, since the viewer branch always
    ''' throws.
    ''' </summary>
    Friend Function GetDocCmtStat(memId As Integer, isFam As Boolean, ByRef outStat As Evaluation.Status.Model) As Boolean
        If ImageViewerIsActive Then
            Throw New NotImplementedException
        End If
        Return ctrlDwnldLst.GetDocCmtStat(memId, isFam, outStat)
    End Function


    ''' <summary>
    ''' Always reads from the list control, even while the tile viewer is shown; GetMember and
    ''' GetFamFromMem below do the same.
    ''' </summary>
    Friend Function GetSortFields() As SortFieldCollection
        Return ctrlDwnldLst.GetSortFields()
    End Function

    Sub ScrollToRowByKey(memId As Long)
        If ImageViewerIsActive Then
            imViewer.ScrollToRowByKey(memId)
        Else
            ctrlDwnldLst.ScrollToRowByKey(memId)
        End If
    End Sub


    Sub SelectRowByKey(memId As Long)
        If ImageViewerIsActive Then
            imViewer.SelectRowByKey(memId)
        Else
            ctrlDwnldLst.SelectRowByKey(memId)
        End If
    End Sub

    Friend Function GetMember(memId As Integer, ByRef m As SearchArea.PatentMember) As Boolean
        Return Me.ctrlDwnldLst.GetMember(memId, m)
    End Function

    Friend Function GetFamFromMem(memId As Integer) As Integer
        Return ctrlDwnldLst.GetFamFromMem(memId)
    End Function

    Public ReadOnly Property ImageViewerIsActive As Boolean
        Get
            ' Evaluated on every access, so no cached flag has to be kept in step with the view
            ' mask.
            Return OptionEnabled(ResultListViewOptions.imageViewer)
        End Get
    End Property


    Public Function GetSelMemIds() As Integer()
        If ImageViewerIsActive Then
            Return imViewer.GetSelMemIds()
        End If
        Return ctrlDwnldLst.GetSelMemIds()
    End Function


    Friend Sub UpdateLinkIcon(docId As Long, v As Boolean)
        ' Silently ignored while the tile viewer is active.
        If Not ImageViewerIsActive Then
            ctrlDwnldLst.UpdateLinkIcon(docId, v)
        End If
    End Sub


    Friend Sub SetAddFldValues(chngAddFldData As AdditionalFieldDataList)
        ' List-only: calling it with the tile viewer active raises InvalidOperationException
        ' instead of being ignored.
        If ImageViewerIsActive Then
            Throw New InvalidOperationException("")
        End If
        ctrlDwnldLst.SetAddFldValues(chngAddFldData)
    End Sub


    Friend Sub SelectPrevious()
        If ImageViewerIsActive Then
            imViewer.SelectPrevious()
        Else
            ctrlDwnldLst.SelectPrevious()
        End If
    End Sub


    ''' <summary>
    ''' Updates the read status on the member object in m_result, which ShowResult must have set; an
    ''' id missing from MemberList changes nothing and skips RefreshStatus.
    ''' </summary>
    Friend Sub SetMemStat(memId As Integer, stat As SipPatentMember.ReadStatus)
        Dim m As SearchArea.PatentMember = Nothing
        If m_result.MemberList.TryGetValue(memId, m) Then
            m.ReadStat = stat
            If ImageViewerIsActive Then
                ' Only the first tile with a matching MemID is updated; the list control gets no
                ' direct call here.
                For Each tile As ImageTile In imViewer.DataContextVM.Images
                    If tile.MemID = memId Then
                        tile.ReadStatus = stat
                        Exit For
                    End If
                Next
            End If
            RefreshStatus()
        End If
    End Sub


    Friend Sub ShowPatentData()
        If ImageViewerIsActive Then
            imViewer.ShowPatentData()
        Else
            ctrlDwnldLst.ShowPatentData()
        End If
    End Sub


    Friend Sub OnAddOrChangedDocComment(memId As Integer, newDocStatus As Evaluation.Status.Model, FamMaxCmtStatus As Evaluation.Status.Model)
        If ImageViewerIsActive Then
            Throw New NotImplementedException
        End If
        ctrlDwnldLst.OnAddOrChangedDocComment(memId, newDocStatus, FamMaxCmtStatus)
    End Sub


    ''' <summary>
    ''' Like GetUnReadMemIds below, this works only for the list; the viewer branch throws.
    ''' </summary>
    Public Function GetNotRelMemIds() As Integer()
        If ImageViewerIsActive Then
            Throw New NotImplementedException
        End If
        Return ctrlDwnldLst.GetNotRelMemIds()
    End Function


    Public Function GetUnReadMemIds() As Integer()
        If ImageViewerIsActive Then
            Throw New NotImplementedException
        End If
        Return ctrlDwnldLst.GetUnReadMemIds()
    End Function


    ''' <summary>
    ''' Filter decision for one member. With filtering off, or with none of showRead, showUnRead and
    ''' showNotRel set, every member matches. A not-relevant member matches only through showNotRel,
    ''' even if it is also read; otherwise showRead matches read members and showUnRead members
    ''' whose status is unread. Example: mask showRead (128) alone gives True for a read member,
    ''' False for an unread one and False for a read member that is not relevant.
    ''' </summary>
    Public Function PatentMatchesFilter(m As SearchArea.PatentMember) As Boolean
        Dim bMatch As Boolean = False
        If Not _bIsFilterEnabled Then
            Return True
        End If
        If Not OptionEnabled(ResultListViewOptions.showRead) AndAlso
            Not OptionEnabled(ResultListViewOptions.showUnRead) AndAlso
            Not OptionEnabled(ResultListViewOptions.showNotRel) Then
            Return True
        End If
        If m.IsNotRelevant Then
            If OptionEnabled(ResultListViewOptions.showNotRel) Then
                bMatch = True
            End If
        ElseIf OptionEnabled(ResultListViewOptions.showRead) And m.IsRead Then
            bMatch = True
        ElseIf OptionEnabled(ResultListViewOptions.showUnRead) And m.ReadStat = SipPatentMember.ReadStatus.unread Then
            bMatch = True
        End If
        Return bMatch
    End Function


    Private Sub StartPageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StartPageToolStripMenuItem.Click
        Try
            StartPageMenuClick()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    Public Shared Sub Check4Update(bAtProgramStart As Boolean)
        UpdateINAV(bAtProgramStart)
    End Sub


    ''' <summary>
    ''' Builds the update preparator from the shared app data path, the program folder and the
    ''' configured update URL and template, then lets it run the check with the caller's start-up
    ''' flag and the user's AutoUpdate setting.
    ''' </summary>
    Private Shared Function UpdateINAV(bAtProgramStart As Boolean) As Boolean

        Dim bOK As Boolean = False
        Dim strAllUserAppData As String =
            INavOptions.ExtendedInterface.AppDataPath
        Dim strLocalInstallPath As String = My.Application.Info.DirectoryPath

        Dim bIsDevEnv As Boolean =
            InavBasics.ModHelpFunctions.IsDevEnv(strLocalInstallPath)
        ' When IsDevEnv reports a development environment, the install path is redirected to
        ' Portable\comp below the app data path, and both folder levels are created if the target
        ' is missing.
        If bIsDevEnv = True Then
            strLocalInstallPath =
                strAllUserAppData &
                "\Portable\comp"
            If Directory.Exists(strLocalInstallPath) = False Then
                Directory.CreateDirectory(strAllUserAppData & "\Portable")
                Directory.CreateDirectory(strAllUserAppData & "\Portable\comp")
            End If
        End If
        Dim strInavUpdateUrl As String =
                 InavConfigIni.Default.UpdateURL
        Dim strInavTemplateName As String =
                  InavConfigIni.Default.UpdateVorlage

        Dim preparator As New UpdateExchange.CUpdatePreparator(
            strAllUserAppData,
            strLocalInstallPath,
            strInavUpdateUrl,
            strInavTemplateName) With {
                .m_IsDevenv = bIsDevEnv,
                 .m_ClientVersion =
             VelneZa.ClientVersion.Version
            }
        Dim bAutoUpdate As Boolean =
            INavOptions.InavUserIni.Instance.AutoUpdate
        ' The user's special template is set before Check4Update so the check uses it.
        preparator.SetSpecialUpdateTemplate(INavOptions.InavUserIni.Instance.SpecialUpdateTemplate)
        preparator.Check4Update(bAtProgramStart, bAutoUpdate)
        Return bOK
    End Function

    Private Sub AppClose()
        CloseWithoutAsking()
    End Sub

    Private Sub KopierenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles KopierenToolStripMenuItem.Click
        Try
            ' The shared instance is shown modally and closed once the dialog returns.
            CopyAllItems.Instance.ShowDialog()
            CopyAllItems.Instance.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Plain consecutive values, not flags, unlike ResultListViewOptions.
    ''' </summary>
    Private Enum EMenuAnalyseOption As Integer
        optAll = 0
        optSelected = 1
        optVisible = 2
        optRead = 3
        optUnread = 4
        optNotRel = 5
    End Enum

    ''' <summary>
    ''' eAvailableTimingDefault and eAvailableTimingInterval1 share the value 1, so they compare
    ''' equal and converting 1 back to a name yields only one of them.
    ''' </summary>
    Public Enum EnumAvailableAutoPageTimings As Integer
        eAvailableTimingDefault = 1
        eAvailableTimingInterval1 = 1
        eAvailableTimingInterval2 = 2
        eAvailableTimingInterval3 = 3
        eAvailableTimingInterval4 = 4
    End Enum

    Delegate Sub DelegateWithoutArguments()

    ''' <summary>
    ''' The exit button shows only in the image viewer; the extra columns belong to the list.
    ''' </summary>
    Public Sub UpdateMenu(ByVal isImageViewer As Boolean)
        ToolStripButtonExitImager.Visible = isImageViewer
        ColumnsToolStripMenuItem.Enabled = Not isImageViewer
    End Sub

    ''' <summary>
    ''' Sets the checks of the view and filter items from the stored view mask.
    ''' </summary>
    Private Sub SetViewChecks()
        ' Each item tests one bit of the stored mask; each toolbar button copies the state of its
        ' menu item, so the two show the same state after this runs.
        Dim mask As ResultListViewOptions = ResultListViewMask
        ImageToolStripMenuItem.Checked = (mask And ResultListViewOptions.image) <> 0
        ImageViewerToolStripMenuItem.Checked = (mask And ResultListViewOptions.imageViewer) <> 0
        AbstractToolStripMenuItem.Checked = (mask And ResultListViewOptions.abstract) <> 0
        FamCmtToolStripMenuItem.Checked = (mask And ResultListViewOptions.famcmt) <> 0
        OnePerFamToolStripMenuItem.Checked = (mask And ResultListViewOptions.onePerFam) <> 0
        SetReadToolStripMenuItem.Checked = (mask And ResultListViewOptions.showRead) <> 0
        ToolStripButtonShowRead.Checked = SetReadToolStripMenuItem.Checked
        SetUnReadToolStripMenuItem.Checked = (mask And ResultListViewOptions.showUnRead) <> 0
        ToolStripButtonShowUnRead.Checked = SetUnReadToolStripMenuItem.Checked
        SetNotRelToolStripMenuItem.Checked = (mask And ResultListViewOptions.showNotRel) <> 0
        ToolStripButtonShowNotRel.Checked = SetNotRelToolStripMenuItem.Checked
    End Sub

    ''' <summary>
    ''' Builds the Columns menu from the list's optional columns (item name = column key) and
    ''' applies the visibility stored under ColumnVisibleList. Runs on the init thread.
    ''' </summary>
    Private Sub InitColumnOptions()
        ' Column names are read on the calling thread; a stored option marks column Val1 visible
        ' when its Val2 is 1. Example: entries (5, 1) and (7, 0) check column 5 and leave 7
        ' unchecked, and a column with no entry is unchecked and hidden too.
        Dim cols = ctrlDwnldLst.GetColumnList()
        Dim opts As New VelneZa.ServerOptionList(VelneZa.ServerUserOptions.UserOptions, "ColumnVisibleList")
        Dim visible As New Dictionary(Of Integer, Boolean)
        For Each o In opts.GetOptionList()
            ' A later entry for the same Val1 overwrites an earlier one.
            visible(o.Val1) = o.Val2 = 1
        Next
        ' Menu items must be created on the UI thread, so only this part is invoked; the list's
        ' column visibility is then set on the calling thread with the same rule.
        Invoke(Sub()
                   ColumnsToolStripMenuItem.DropDownItems.Clear()
                   For Each c In cols
                       Dim item As New ToolStripMenuItem(c.Value) With {.Name = c.Key.ToString(), .Checked = visible.ContainsKey(c.Key) AndAlso visible(c.Key)}
                       ColumnsToolStripMenuItem.DropDownItems.Add(item)
                   Next
               End Sub)
        For Each c In cols
            ctrlDwnldLst.SetColumnVisible(c.Key, visible.ContainsKey(c.Key) AndAlso visible(c.Key))
        Next
    End Sub

    ''' <summary>
    ''' Creates the tile viewer in its host, in the place of the result list.
    ''' </summary>
    Private Sub InitImageViewer()
        ' The host starts hidden and is brought in front of the other docked controls, so once
        ' made visible it covers the list with DockStyle.Fill.
        imViewer = New ImageViewer()
        imageViewerHost = New ElementHost With {.Dock = DockStyle.Fill, .Visible = False, .Child = imViewer}
        Me.Controls.Add(imageViewerHost)
        imageViewerHost.BringToFront()
    End Sub

    ''' <summary>
    ''' Shows the count as text in the status viewer's Loaded field.
    ''' </summary>
    Public Sub UpdateProgressStatus(ByVal count As Integer)
        StatusViewer.Instance.SetText(CStr(count), False, StatusViewer.typeStat.Loaded)
    End Sub

    ''' <summary>
    ''' An open word statistic follows the selection.
    ''' </summary>
    Public Sub SetKeyWordsDocIds()
        ' Nothing happens unless the word statistic is visible; Download is called for the
        ' selected documents in the selected language before the ids and the loader are handed
        ' over.
        If KeyWords.KeyWords_Itf.Visible Then
            Dim ids = GetSelDocIdsInt()
            Dim ftl As New VelneZa.DocDataDownload.FullTextLoader(ids, LngSelect.LocalisationDb.SelectedLng)
            ftl.Download()
            KeyWords.KeyWords_Itf.SetKeyWordsDocIds(ids, ftl)
        End If
    End Sub

    Private Sub HelpToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HelpToolStripMenuItem.Click
        ShowHelp()
    End Sub

    Private Sub FormMainOverView_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles Me.HelpRequested
        ' Marking the event handled stops it from being passed on further, so only this help is
        ' opened.
        hlpevent.Handled = True
        ShowHelp()
    End Sub

    Private Sub ShowHelp()
        Try
            VelneZa.HelpLink.OpenHelp("G_Lnk_Help_Search4ip_")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        Dim about As New WindowAbout()
        ' Lets the WPF window receive keyboard input while it is opened from this WinForms form.
        ElementHost.EnableModelessKeyboardInterop(about)
        about.ShowDialog()
    End Sub

    ''' <summary>
    ''' Opens the ChangeLog.txt shipped beside the program, when there is one.
    ''' </summary>
    Private Sub ChangeLogToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ChangeLogToolStripMenuItem.Click
        Dim fn As String = Path.Combine(System.Windows.Forms.Application.StartupPath, "ChangeLog.txt")
        ' When the file is absent the click does nothing; Process.Start opens the file with the
        ' program associated with .txt.
        If File.Exists(fn) Then System.Diagnostics.Process.Start(fn)
    End Sub

    Private Sub Check4UpdateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Check4UpdateToolStripMenuItem.Click
        Check4Update(False)
    End Sub

    Private Sub OptionsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OptionsToolStripMenuItem.Click
        ' Each click creates a new options window and keeps only the latest in m_frmOpt2; it opens
        ' modelessly.
        m_frmOpt2 = New InavOptionsUi.FormOptionsWPF(New InavOptionsUi.OptionsViewModel(VelneZa.MessageCompClient.CustomProxyCfg.Default(), VelneZa.User.Login.ActiveUser.Id, VelneZa.User.Login.ActiveUser.PlusServiceActive))
        ElementHost.EnableModelessKeyboardInterop(m_frmOpt2)
        m_frmOpt2.Show()
    End Sub

    Private Sub ApplicantGrouping_Click(sender As Object, e As EventArgs) Handles ApplicantGroupingToolStripMenuItem.Click, ToolStripButtonApplicantGrouping.Click
        ApplicantForm = ApplicantClass2.AssignApplicantToGroupDialog.OpenDialog(VelneZa.User.Login.ActiveUser.Id, Glob1.Search.serverTabId)
        ' OpenDialog can return Nothing, and then nothing is shown.
        If ApplicantForm IsNot Nothing Then ApplicantForm.Show()
    End Sub

    ''' <summary>
    ''' Starts the clever search for the first selected patent, as the patent view does.
    ''' </summary>
    Private Sub CleverSearch_Click(sender As Object, e As EventArgs) Handles CleverSearchToolStripMenuItem.Click, ToolStripButtonCleverSearch.Click
        Dim docIds = GetSelDocIdsInt()
        Dim memIds = GetSelMemIds()
        ' Both selections must be non-empty; only the first document id and the first member id
        ' are passed.
        If docIds.Length > 0 AndAlso memIds.Length > 0 Then Glob1.StartCleverSearch(docIds(0), memIds(0))
    End Sub

    Private Sub OpenKeyWords_Click(sender As Object, e As EventArgs) Handles OpenKeyWordsToolStripMenuItem.Click, ToolStripButtonOpenKeyWords.Click
        ' Runs after the modal dialog closes and feeds the current selection only if the word
        ' statistic is still visible.
        KeyWords.KeyWords_Itf.ShowDialog()
        SetKeyWordsDocIds()
    End Sub

    Private Sub ResultSetSortOrderToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ResultSetSortOrderToolStripMenuItem.Click
        ' The sort dialog works on the list control even while the tile viewer is active and is
        ' disposed when it closes.
        Using frm As New FormSortOrder(ctrlDwnldLst)
            frm.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' A right click on the list opens the read-status and copy menu.
    ''' </summary>
    Private Sub ctrlDwnldLst_MouseDown(sender As Object, e As MouseEventArgs) Handles ctrlDwnldLst.MouseDown
        If e.Button <> MouseButtons.Right Then Exit Sub
        ' The menu and its read status images are built on the first right click and reused
        ' afterwards.
        If mResLstCntxMenu Is Nothing Then
            mResLstCntxMenu = New SipResultListContextMenu()
            mResLstCntxMenu.AddReadStatImage(0, My.Resources.Unread_13)
            mResLstCntxMenu.AddReadStatImage(8, My.Resources.Read_13)
            mResLstCntxMenu.AddReadStatImage(24, My.Resources.NotRel_13)
        End If
        ' The active task is passed only when it is a Task; otherwise TryCast yields Nothing.
        mResLstCntxMenu.Show(ctrlDwnldLst, e.Location, TryCast(VelneZa.Tasks.TaskManager.ActiveTask, VelneZa.Tasks.Task))
    End Sub

    ''' <summary>
    ''' Each value is a separate bit, so several options combine in one mask and are tested with
    ''' And, as in SetViewChecks.
    ''' </summary>
    <Flags>
    Public Enum ResultListViewOptions As Integer
        none = 0
        image = 1
        imageViewer = 2
        abstract = 4
        onePerFam = 8
        showOld = 16
        showUpd = 32
        showNew = 64
        showRead = 128
        showUnRead = 256
        showNotRel = 1024
        famcmt = 2048
    End Enum

End Class
