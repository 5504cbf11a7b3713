' Routes keyboard shortcuts, menu and toolbar clicks to search dialogs, folder (segment) trees and
' read-status changes, all working on the shared MeGlob.Glob1 state. Folder assignment and
' start-page setup start new threads; the start page is marshalled back to the UI thread with
' Invoke, and UpdateTitle marshals itself when called from another thread. Selecting a folder
' whose Id is above 100000000 uploads server data and then loads its patents: server table, then
' SearchResult.Parse, then ReadSearchResult, with the folder stored as SegmentModel.DefaultSegment
' for the title. The assign and selection tree windows are cached in PubSgtPool by key, and
' handlers are attached only when a tree is first created.
Imports RentaRia
Imports INavOptions
Imports SearchArea
Imports VelneZa
Imports VelneZa.Projects
Imports VelneZa.User
Imports VelneZa.Processes
Imports VelneZa.Tasks
Imports Shortcuts
Imports LngSelect
Imports System.Text
Imports IxsaLix.Types
Imports ActionItems

Partial Public Class FormMainOverView
    Inherits InavBaseForm

#Region "Fields"

#End Region ' Fields

#Region "Shortcuts"

    ''' <summary>
    ''' Maps a shortcut type to its action, and types not listed do nothing. Marking read or not
    ''' relevant refreshes the status and then advances to the next patent. Marking unread only
    ''' refreshes, so the selection stays on the same patent. The five folder-assign types all go to
    ''' one helper, which finds the folder configured for that shortcut.
    ''' </summary>
    Private Sub ExecuteShortcutAction(ByVal scType As ShortcutType)
        If scType = ShortcutType.NEXT_PATENT Then
            MeGlob.Glob1.SelectNextPatent()
        ElseIf scType = ShortcutType.PREV_PATENT Then
            MeGlob.Glob1.SelectPrevPatent()
        ElseIf scType = ShortcutType.NEXT_IMAGE Then
            MeGlob.Glob1.SelectNextImage()
        ElseIf scType = ShortcutType.PREV_IMAGE Then
            MeGlob.Glob1.SelectPrevImage()
        ElseIf scType = ShortcutType.SET_UNREAD Then
            MeGlob.Glob1.SetMemStat(GetSelMemIds, SipPatentMember.ReadStatus.unread)
            RefreshStatus()
        ElseIf scType = ShortcutType.SET_READ Then
            MeGlob.Glob1.SetMemStat(GetSelMemIds, SipPatentMember.ReadStatus.read)
            RefreshStatus()
            MeGlob.Glob1.SelectNextPatent()
        ElseIf scType = ShortcutType.SET_NOTREL Then
            MeGlob.Glob1.SetMemStat(GetSelMemIds, SipPatentMember.ReadStatus.notrelevant)
            RefreshStatus()
            MeGlob.Glob1.SelectNextPatent()
        ElseIf scType = ShortcutType.SEGMENT_ASSIGN1 Then
            ExecuteSegmentAssignShortcut(scType)
        ElseIf scType = ShortcutType.SEGMENT_ASSIGN2 Then
            ExecuteSegmentAssignShortcut(scType)
        ElseIf scType = ShortcutType.SEGMENT_ASSIGN3 Then
            ExecuteSegmentAssignShortcut(scType)
        ElseIf scType = ShortcutType.SEGMENT_ASSIGN4 Then
            ExecuteSegmentAssignShortcut(scType)
        ElseIf scType = ShortcutType.SEGMENT_ASSIGN5 Then
            ExecuteSegmentAssignShortcut(scType)
        End If
    End Sub

    ''' <summary>
    ''' Uses the folder configured on the shortcut in the default list, and an Id of 0 or below
    ''' means no folder is set, so nothing happens. When the pool holds at least one tree, the
    ''' assignment goes through the pool on this thread. Otherwise it falls back to AssignMemToSgt
    ''' on a new thread. The Return keeps both paths from running for the same key press.
    ''' </summary>
    Private Sub ExecuteSegmentAssignShortcut(ByVal scType As ShortcutType)
        Dim sc As Shortcut = ShortcutList.DefaultList.GetFromType(scType)
        If sc.Segment.Id > 0 Then
            If MeGlob.Glob1.PubSgtPool.GetTreeCount > 0 Then
                MeGlob.Glob1.PubSgtPool.AssignMemIds(sc.Segment.Id, GetSelMemIds)
                Return
            End If
            AssignMemToSgt(sc.Segment.Id, GetSelMemIds)
        End If
    End Sub

#End Region ' Shortcuts

#Region "Functions"

    ''' <summary>
    ''' Puts the empty-list message on whichever view is showing: the image viewer when it is
    ''' active, otherwise the download list.
    ''' </summary>
    Friend Sub ShowEmptyMessage()
        If Me.ImageViewerIsActive Then
            imViewer.ShowEmptyMessage()
        Else
            ctrlDwnldLst.ShowEmptyMessage()
        End If
    End Sub

    ''' <summary>
    ''' Starts the server assignment on a new thread, so the caller returns before it finishes. Both
    ''' arguments are captured by the lambda as they are at the moment of the call.
    ''' </summary>
    Private Sub AssignMemToSgt(ByVal sgtId As Long, ByVal memIds As Integer())
        Dim myThread As New System.Threading.Thread(Sub() TH_AssignMemToSgt(sgtId, memIds))
        myThread.Name = "AssignMemToSgt"
        myThread.Start()
    End Sub

    ''' <summary>
    ''' Runs on the worker thread for the active user, and any failure is shown as a message box
    ''' from that thread.
    ''' </summary>
    Private Sub TH_AssignMemToSgt(ByVal sgtId As Long, ByVal memIds As Integer())
        Try
            SegmentAssign.AssignMemIds(VelneZa.User.Login.ActiveUser.Id, sgtId, memIds, "")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The worker thread exists only to post the setup back to the UI thread. The setup therefore
    ''' runs when the UI thread next processes messages, not during this call.
    ''' </summary>
    Private Sub InitStartPage(ByVal inFirstRun As Boolean)
        If Not Me.IsHandleCreated Then Me.CreateHandle()
        Dim myThread As New System.Threading.Thread(Sub() THREAD_InitStartPage(inFirstRun))
        myThread.Name = "InitStartPage"
        myThread.Start()
    End Sub

    Private Sub THREAD_InitStartPage(ByVal inFirstRun As Boolean)
        ' Invoke needs a window handle, which InitStartPage creates on the calling thread. The
        ' worker then blocks until the UI thread has run the setup.
        Me.Invoke(New System.Windows.Forms.MethodInvoker(Sub() INVOKE_InitStartPage(inFirstRun)))
    End Sub

    ''' <summary>
    ''' Builds the start page only once and keeps it hidden and docked to fill until ShowMainView
    ''' decides what to display. On a first run, an active process service or the ShowStartPage user
    ''' option leads to ShowMainView(True). Any later run always calls ShowMainView(False), whatever
    ''' the options say.
    ''' </summary>
    Private Sub INVOKE_InitStartPage(ByVal inFirstRun As Boolean)
        Try
            If m_StartPage Is Nothing Then
                ' The menu item's Enabled state is saved here and restored after the start page is
                ' constructed, so any change made during construction does not last.
                Dim bImgEnabled = Me.ImageViewerToolStripMenuItem.Enabled
                m_StartPage = New DownloadAreaStartPage(mainSmallImageList)
                Me.ImageViewerToolStripMenuItem.Enabled = bImgEnabled
                m_StartPage.Dock = DockStyle.Fill
                m_StartPage.Visible = False
            End If
            If inFirstRun AndAlso VelneZa.User.Login.ActiveUser.IsProcessServiceActive Then
                ShowMainView(True)
            ElseIf inFirstRun And INavOptions.InavUserIni.Instance.ShowStartPage Then
                ShowMainView(True)
            Else
                ShowMainView(False)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

#End Region ' Functions

#Region "Events"

    ''' <summary>
    ''' Once the start page has finished hiding, shows the main view the same way a non-first run
    ''' does.
    ''' </summary>
    Private Sub StartPage_HideDone() Handles m_StartPage.HideDone
        Me.ShowMainView(False)
    End Sub

    Private Sub ToolStripButtonOpenResearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonOpenResearch.Click
        Try
            MeGlob.Glob1.Search.OpenSearchDialog(False, Nothing, False)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub SearchHistoryToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SearchHistoryToolStripMenuItem.Click
        Try
            SearchHistory.Instance.Show()
        Catch ex As Exception
            MsgBox("Error in function SearchHistoryToolStripMenuItem_Click: " + ex.Message)
        End Try
    End Sub

    Private Sub ResultSetToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ResultSetToolStripMenuItem.Click
        Try
            MeGlob.Glob1.CreateNewResultSetForm()
            MeGlob.Glob1.m_FormResultSetOverview.Open_FromDownloadArea(Me)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub ManageSearchToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ManageResearchToolStripMenuItem.Click
        Try
            MeGlob.Glob1.Search.OpenResearchOverview()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Passing 0 as the key selects the default assign tree (key 2). The returned window is kept in
    ''' FolderAssignForm.
    ''' </summary>
    Private Sub FolderAssignmentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolderAssignmentToolStripMenuItem.Click
        Try
            FolderAssignForm = ShowPublicSegmentsAssign(0, 0)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the folder selection tree (always key 1) with no folder preselected, since sgtId is 0.
    ''' The toolbar button below does the same.
    ''' </summary>
    Private Sub FolderSelectionAndAdministrationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolderSelectionAndAdministrationToolStripMenuItem.Click
        Try
            FolderAdministrationForm = ShowPublicSegments(0, 0)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub ToolStripButtonFolderSelectionAndAdministration_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonFolderSelectionAndAdministration.Click
        Try
            FolderAdministrationForm = ShowPublicSegments(0, 0)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same action as the menu item FolderAssignmentToolStripMenuItem.
    ''' </summary>
    Private Sub ToolStripButtonFolderAssignment_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonFolderAssignment.Click
        Try
            FolderAssignForm = ShowPublicSegmentsAssign(0, 0)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub ToolStripButtonShowDlgHighlighting_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonShowDlgHighlighting.Click
        Try
            MeGlob.Glob1.Search.ShowHighlightingMenu()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A key of 0 maps to 2, and any other key is used as given, so inKey 0 gives key 2 and inKey 5
    ''' gives key 5. A tree is created and has its assign and select handlers attached only when the
    ''' pool lacks that key. Later calls reuse the cached window, which keeps the handlers it
    ''' already has, so each event is still handled once. The window is restored if minimized,
    ''' activated, and the folder references are downloaded again.
    ''' </summary>
    Public Function ShowPublicSegmentsAssign(ByVal sgtId As Long, ByVal inKey As Int32) As SIPServerTreeWPF.FormSegmentAssign
        Dim frm As SIPServerTreeWPF.FormSegmentAssign
        Dim key As Int32
        If inKey = 0 Then
            key = 2
        Else
            key = inKey
        End If
        If Not MeGlob.Glob1.PubSgtPool.ContainsTree(key) Then
            frm = MeGlob.Glob1.PubSgtPool.CreateAssignTree(key)
            ' If the form's DataContext is not the expected view model, the tree is shown without
            ' any handlers.
            Dim viewMdl = TryCast(frm.DataContext, SIPServerTreeWPF.FormSegmentAssignViewModel)
            If viewMdl IsNot Nothing Then
                AddHandler viewMdl.AssignToSegment, AddressOf PublicSegmentAssign_Select
                AddHandler viewMdl.SegmentSelect, AddressOf PublicSegmentSelect_SelectAssign
            End If
        Else
            frm = MeGlob.Glob1.PubSgtPool.GetAssignTree(key)
        End If
        If frm IsNot Nothing Then
            frm.Show()
            frm.Activate()
            If frm.WindowState = System.Windows.WindowState.Minimized Then frm.WindowState = System.Windows.WindowState.Normal
            frm.BringIntoView()
            MeGlob.Glob1.Search.DownloadSgtRef()
        End If
        Return frm
    End Function

    ''' <summary>
    ''' Always works on key 1 and ignores inKey. Handlers are attached only when the pool creates
    ''' the tree, as in the assign variant. After the window is shown, a positive sgtId is selected
    ''' in the tree when the pool knows that segment. For example, the menu's (0, 0) shows the tree
    ''' with nothing selected. DownloadSgtRef runs even when no form came back.
    ''' </summary>
    Public Function ShowPublicSegments(ByVal sgtId As Long, ByVal inKey As Int32) As SIPServerTreeWPF.FormSegmentSelection
        Dim frm As SIPServerTreeWPF.FormSegmentSelection
        Dim key As Int32 = 1
        Dim viewMdl As SIPServerTreeWPF.FormSegmentSelectionViewModel
        If Not MeGlob.Glob1.PubSgtPool.ContainsTree(key) Then
            frm = MeGlob.Glob1.PubSgtPool.CreateSelectionTree(key)
            If frm IsNot Nothing Then
                viewMdl = TryCast(frm.DataContext, SIPServerTreeWPF.FormSegmentSelectionViewModel)
                If viewMdl IsNot Nothing Then
                    AddHandler viewMdl.SegmentSelect, AddressOf PublicSegmentSelect_Select
                End If
            End If
        Else
            frm = MeGlob.Glob1.PubSgtPool.GetSelectionForm
        End If
        If frm IsNot Nothing Then
            frm.Show()
            frm.Activate()
            If frm.WindowState = System.Windows.WindowState.Minimized Then frm.WindowState = System.Windows.WindowState.Normal
            frm.BringIntoView()
            viewMdl = TryCast(frm.DataContext, SIPServerTreeWPF.FormSegmentSelectionViewModel)
            If viewMdl IsNot Nothing AndAlso sgtId > 0 Then
                Dim sgt As SIPServerTreeWPF.SegmentViewModel = MeGlob.Glob1.PubSgtPool.GetWpfSegment(sgtId)
                If sgt IsNot Nothing Then viewMdl.SelectSegment(sgt)
            End If
        End If
        MeGlob.Glob1.Search.DownloadSgtRef()
        Return frm
    End Function

    ''' <summary>
    ''' Pushes pending server data first, then loads patents only for Ids above 100000000. An Id of
    ''' 100000001 loads; an Id of 100000000 only uploads.
    ''' </summary>
    Private Sub PublicSegmentSelect_Select(ByVal sender As SIPServerTreeWPF.FormSegmentSelectionViewModel, ByVal sgt As SegmentModel)
        MeGlob.Glob1.Server.UploadServerData()
        If sgt.Id > 100000000 Then
            LoadPublicSegmentPatents(sgt)
        End If
    End Sub

    ''' <summary>
    ''' Same rule for a folder picked inside the assign tree: upload always, load patents only for
    ''' Ids above 100000000.
    ''' </summary>
    Private Sub PublicSegmentSelect_SelectAssign(ByVal sender As SIPServerTreeWPF.FormSegmentAssignViewModel, ByVal sgt As SegmentModel)
        MeGlob.Glob1.Server.UploadServerData()
        If sgt.Id > 100000000 Then
            LoadPublicSegmentPatents(sgt)
        End If
    End Sub

    ''' <summary>
    ''' Runs the assignment on a new thread and passes along the view model that raised the event,
    ''' so the worker can call back into that tree.
    ''' </summary>
    Private Sub PublicSegmentAssign_Select(ByVal sender As SIPServerTreeWPF.FormSegmentAssignViewModel, ByVal sgt As SegmentModel, ByVal ctrlPressed As Boolean)
        Dim myThread As New System.Threading.Thread(Sub() THREAD_PublicSegmentAssign_Select(sender, sgt, ctrlPressed))
        myThread.Name = "PublicSegmentAssign_Select"
        myThread.Start()
    End Sub

    ''' <summary>
    ''' Uploads server data, then for Ids above 100000000 either assigns the selected members or,
    ''' when Ctrl is held, removes them. Member-based folders remove by member id. Other folders
    ''' remove by family id from GetSelFamIds, so the member swap below does not apply to them.
    ''' </summary>
    Private Sub THREAD_PublicSegmentAssign_Select(ByVal sender As SIPServerTreeWPF.FormSegmentAssignViewModel, ByVal sgt As SegmentModel, ByVal ctrlPressed As Boolean)
        Try
            MeGlob.Glob1.Server.UploadServerData()
            If sgt.Id > 100000000 Then
                Dim memIds As Int32() = GetSelMemIds()
                Dim iMemId As Integer = 0
                If MeGlob.Glob1.PatentView IsNot Nothing AndAlso MeGlob.Glob1.PatentView.Visible Then
                    iMemId = MeGlob.Glob1.PatentView.MemId
                End If
                ' When exactly one member is selected and a visible patent view shows a different
                ' one, the displayed member is used. For example, selection {42} with the view on
                ' 57 becomes {57}. With two members selected the array is left as it is.
                If iMemId <> 0 AndAlso memIds.Length = 1 AndAlso memIds(0) <> iMemId Then memIds(0) = iMemId
                If ctrlPressed Then
                    If sgt.IsMemBased Then
                        sender.DeAssignMemIds(sgt.Id, memIds, True)
                    Else
                        sender.DeAssignFamIds(sgt.Id, GetSelFamIds, True)
                    End If
                Else
                    sender.AssignMemIds(memIds, sgt.Id, True)
                End If
                ' Focus returns to this form unless a patent view exists and is visible, in which
                ' case the view keeps focus. Invoke is needed because this code runs on the worker
                ' thread.
                If MeGlob.Glob1.PatentView IsNot Nothing Then
                    If Not MeGlob.Glob1.PatentView.Visible Then
                        If Me.InvokeRequired Then
                            Me.Invoke(New System.Windows.Forms.MethodInvoker(Sub() Focus()))
                        Else
                            Focus()
                        End If
                    End If
                ElseIf Me.InvokeRequired Then
                    Me.Invoke(New System.Windows.Forms.MethodInvoker(Sub() Focus()))
                Else
                    Focus()
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Blocks further folder clicks in the pool while the server table is fetched and parsed. The
    ''' unlock sits after the Try, so it still runs when the load fails with a handled error. The
    ''' title is updated both before and after, so it shows the new folder once loading ends.
    ''' </summary>
    Private Sub LoadPublicSegmentPatents(ByVal sgt As SegmentModel)
        UpdateTitle()
        HideStartPage()
        Me.ShowWaitMessage()
        MeGlob.Glob1.PubSgtPool.LockSegmentClick(True)
        Try
            Dim tab As String = MeGlob.Glob1.Server.GetSvrTabFromSgt(sgt.Id, False, sgt.IsMemBased)
            ' Set after the fetch succeeds but before parsing. If parsing or reading throws, the
            ' title still names this folder even though its results were not read.
            SegmentModel.DefaultSegment = sgt
            Dim result As SearchArea.SearchResult = SearchArea.SearchResult.Parse(tab)
            MeGlob.Glob1.Search.ReadSearchResult(result, True, False, False)
        Catch ex As Exception
            ShowErrorMessage(ex.Message)
        End Try
        MeGlob.Glob1.PubSgtPool.LockSegmentClick(False)

        UpdateTitle()
    End Sub

    ''' <summary>
    ''' Reloads the remembered folder. A default segment is loaded first. Then a cached result, if
    ''' present, is parsed and read after that load; otherwise the segment is loaded a second time.
    ''' For example, with a segment set and no cached result, LoadPublicSegmentPatents runs twice.
    ''' With neither set, only the start page is hidden and the title refreshed.
    ''' </summary>
    Private Sub LoadDefaultPubSgt()
        Dim pubSgt As SegmentModel = SegmentModel.DefaultSegment
        If pubSgt IsNot Nothing Then
            Me.LoadPublicSegmentPatents(pubSgt)
        End If
        Me.HideStartPage()
        If SegmentModel.DefaultSegmentResult IsNot Nothing Then
            Dim result As SearchArea.SearchResult = SearchArea.SearchResult.Parse(SegmentModel.DefaultSegmentResult)
            MeGlob.Glob1.Search.ReadSearchResult(result, True, False, False)
        ElseIf pubSgt IsNot Nothing Then
            LoadPublicSegmentPatents(pubSgt)
        End If
        UpdateTitle()
    End Sub

#Region "Title"

    ''' <summary>
    ''' Can be called from any thread. It does nothing until the window handle exists, because
    ''' Invoke needs that handle.
    ''' </summary>
    Public Sub UpdateTitle()
        If Me.IsHandleCreated Then
            If Me.InvokeRequired Then
                Me.Invoke(New System.Windows.Forms.MethodInvoker(Sub() INVOKE_UpdateTitle()))
            Else
                INVOKE_UpdateTitle()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Gets the main title of the program
    ''' </summary>
    ''' <value>The main title.</value>
    Private ReadOnly Property MainTitle() As String
        Get
            Return My.Application.Info.AssemblyName
        End Get
    End Property

    ''' <summary>
    ''' Starts the title as assembly name and client version. Regular start mode adds one fixed
    ''' label. Any other mode adds process, task, organisation unit and folder parts, each only when
    ''' the object exists and its Id is above 0; the first three also need a non-empty name. The
    ''' parts are joined with " - ", and a " -  " separator with two spaces goes before the first
    ''' part. For example, with only a folder F set, the result is "Name - Version -  &lt;folder
    ''' label&gt;: F".
    ''' </summary>
    Private Sub INVOKE_UpdateTitle()
        Dim titleParts As New List(Of String)
        Me.Text = String.Format("{0} - {1}", Me.MainTitle, VelneZa.ClientVersion.Version)
        If VelneZa.User.Login.StartMode = VelneZa.User.InavStartType.Regular Then
            titleParts.Add("Search4ip")
        Else
            If Not ProcessManager.ActiveProcess Is Nothing _
                AndAlso Not ProcessManager.ActiveProcess.Id <= 0 _
                AndAlso Not ProcessManager.ActiveProcess.Name.Length = 0 Then
                titleParts.Add(LngSelect.My.Resources.strings.process & ": " & ProcessManager.ActiveProcess.Name)
            End If
            If Not TaskManager.ActiveTask Is Nothing _
                AndAlso Not TaskManager.ActiveTask.Id <= 0 _
                AndAlso Not TaskManager.ActiveTask.Name.Length = 0 Then
                titleParts.Add(LngSelect.My.Resources.strings.task & ": " & TaskManager.ActiveTask.Name)
            End If
            If Not ProjectManager.ActiveProject Is Nothing _
                AndAlso Not ProjectManager.ActiveProject.Id <= 0 _
                AndAlso Not ProjectManager.ActiveProject.Name.Length = 0 Then
                titleParts.Add(LngSelect.My.Resources.strings.organisationUnit & ": " & ProjectManager.ActiveProject.Name)
            End If
            If Not SegmentModel.DefaultSegment Is Nothing _
                AndAlso Not SegmentModel.DefaultSegment.Id <= 0 Then
                titleParts.Add(LngSelect.My.Resources.strings.folder & ": " & SegmentModel.DefaultSegment.Name)
            End If
        End If
        ' Starts from the base title already written to Me.Text above, so calling this again does
        ' not stack parts from an earlier title.
        Dim newTitle As New StringBuilder(Me.Text)
        If titleParts.Count > 0 Then
            newTitle.AppendFormat(" -  {0}", String.Join(" - ", titleParts.ToArray))
        End If
        Me.Text = newTitle.ToString()
    End Sub

#End Region ' Title

    Private Sub ShowPatentViewToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ShowPatentViewToolStripMenuItem.Click
        Try
            MeGlob.Glob1.Search.ShowPatentPreView()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the id/name pairs into a list, runs MigrateInstant over it, and rebuilds a dictionary
    ''' for the standard-class search. If two migrated entries share an id, Dictionary.Add throws,
    ''' and the error is shown as critical.
    ''' </summary>
    Private Sub appSipClsAddToSearch(ByVal lst As System.Collections.Generic.Dictionary(Of Integer, System.String)) Handles _analyse.AddSipApplClsToSearch
        Try
            Dim std As New SipStd
            Dim appAdd As New AddApplicantToSearch
            Dim migLst As List(Of KeyNameType) = New List(Of KeyNameType)
            For Each lstObj As KeyValuePair(Of Integer, System.String) In lst
                migLst.Add(New KeyNameType(lstObj.Key, lstObj.Value))
            Next
            migLst = std.MigrateInstant(migLst)
            Dim pindLst As New Dictionary(Of Integer, String)
            For Each kn As KeyNameType In migLst
                pindLst.Add(kn.Id, kn.Name)
            Next
            appAdd.AddtoSipStdSearch(pindLst)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the search dialog first when it is hidden, then adds the user-group applicants to its
    ''' search object. There is no Try here, so errors reach whatever raised the event.
    ''' </summary>
    Private Sub appUsrClsAddToSrch(ByVal lst As System.Collections.Generic.Dictionary(Of Integer, System.String)) Handles _analyse.AddUsrApplClsToSearch
        If Not MeGlob.Glob1.Search.Visible Then MeGlob.Glob1.Search.OpenSearchDialog(False, Nothing, False)
        MeGlob.Glob1.Search.SearchObject.AddAppSearch(lst, SBApplicant.AppSearchType.usergrp)
    End Sub

    Private Sub ToolStripButtonSearchHistory_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonSearchHistory.Click
        Try
            SearchHistory.Instance.Show()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub ToolStripButtonDlgSearchPatentNumber_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonDlgSearchPatentNumber.Click
        Try
            MeGlob.Glob1.Search.OpenPatNoDialog(Nothing)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only Enter starts the search, and it uses the text as typed.
    ''' </summary>
    Private Sub ToolStripTextBoxPatentNumber_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ToolStripTextBoxPatentNumber.KeyDown
        If e.KeyCode = Keys.Enter Then
            RunPatNoSearch(Me.ToolStripTextBoxPatentNumber.Text)
        End If
    End Sub

    ''' <summary>
    ''' When the box still holds the localized placeholder, selects all of it so that typing
    ''' replaces it.
    ''' </summary>
    Private Sub ToolStripTextBoxPatentNumber_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripTextBoxPatentNumber.GotFocus
        If Me.ToolStripTextBoxPatentNumber.Text = LngSelect.My.Resources.strings.patentNumber Then
            Me.ToolStripTextBoxPatentNumber.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Wired to Click despite its name, and does the same placeholder selection as on focus.
    ''' </summary>
    Private Sub ToolStripTextBoxPatentNumber_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripTextBoxPatentNumber.Click
        If Me.ToolStripTextBoxPatentNumber.Text = LngSelect.My.Resources.strings.patentNumber Then
            Me.ToolStripTextBoxPatentNumber.SelectAll()
        End If
    End Sub

    Private Sub ToolStripButtonOpenPatentNumber_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonOpenPatentNumber.Click
        RunPatNoSearch(Me.ToolStripTextBoxPatentNumber.Text)
    End Sub

    ''' <summary>
    ''' Placeholder text is treated as no input: the box is selected and no search runs. Any other
    ''' text is parsed into a patent-number list and handed to the search, and parse or search
    ''' errors are shown as critical.
    ''' </summary>
    Private Sub RunPatNoSearch(ByVal sPatNoText As String)
        Try
            If sPatNoText = LngSelect.My.Resources.strings.patentNumber Then
                Me.ToolStripTextBoxPatentNumber.SelectAll()
                Exit Sub
            End If
            Dim sPatNoL As List(Of SearchArea.PatentNumberParser.TypePatNo) = SearchArea.PatentNumberParser.GetPatNoList(sPatNoText)
            MeGlob.Glob1.Search.RunPatNoSearch(sPatNoL)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Try
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the modal password dialog prefilled with the active user's name. Using disposes the
    ''' dialog when it closes.
    ''' </summary>
    Private Sub ChangePwStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ChangePwdToolStripMenuItem.Click
        Try
            Using change As New FormChangePw
                change.usrNme = VelneZa.User.Login.ActiveUser.Name
                change.ShowDialog()
            End Using
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub OpenResearchToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles OpenResearchToolStripMenuItem.Click
        Try
            MeGlob.Glob1.Search.OpenSearchDialog(False, Nothing, False)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub PatentNumberToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles PatentNumberToolStripMenuItem.Click
        Try
            MeGlob.Glob1.Search.OpenPatNoDialog(Nothing)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub CitationsToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CitationsToolStripMenuItem.Click
        Try
            MeGlob.Glob1.Search.OpenCitationDialog(Nothing, False, False, False)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    Private Sub DownloadCSVToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles DownloadCSVToolStripMenuItem.Click
        Try
            Me.DownloadCSV()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a new downloader for each request and starts the download right away.
    ''' </summary>
    Private Sub DownloadCSV()
        Dim down As CSVDownloader = New CSVDownloader
        down.DoDownload()
    End Sub

    ''' <summary>
    ''' Sets the export form's shared SelectedDocIds delegate to this form's GetSelDocIds on every
    ''' call, so the export reads the current selection. A missing or disposed form is replaced. An
    ''' existing one is restored if minimized and brought to front. Show is called in both cases.
    ''' </summary>
    Public Sub StartWordExport()
        WordExport.FormWordExport.SelectedDocIds = AddressOf GetSelDocIds
        If MeGlob.Glob1.FrmWordExport Is Nothing OrElse MeGlob.Glob1.FrmWordExport.IsDisposed Then
            MeGlob.Glob1.FrmWordExport = New WordExport.FormWordExport
        Else
            If MeGlob.Glob1.FrmWordExport.WindowState = FormWindowState.Minimized Then MeGlob.Glob1.FrmWordExport.WindowState = FormWindowState.Normal
            MeGlob.Glob1.FrmWordExport.BringToFront()
        End If
        MeGlob.Glob1.FrmWordExport.Show()
    End Sub

#End Region 'Events

End Class
