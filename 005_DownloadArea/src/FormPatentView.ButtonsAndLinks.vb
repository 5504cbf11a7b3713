' Turns clicks on the patent view's buttons, links, labels and images into state changes on the
' form and into events for the code hosting it. The family members in meFamily, keyed by DocId,
' are the shared state; meDocId names the current document and meMemId its member id, and most
' handlers look up the current member there. Read and not-relevant status flows through the local
' members, the family table, the read button, the citation tree, the server and the search
' component, and SetReadNotRel is the way in when status changes elsewhere. Switching patents sets
' meDocId and meMemId and then asks the global ViewHandler to load the patent. The enlarged figure
' and the PDF download finish on other threads, so they marshal back with Invoke before touching
' controls.
Imports System.Windows
Imports SIPFamilyChart
Imports SIPCitationTree
Imports SIPServerTreeWPF
Imports Common.Controls
Imports KeyWords
Imports SIP.TextHighlighting
Imports ActionItems
Imports LngSelect.LocalisedControls
Imports VelneZa.Tasks.Items
Imports System.Threading
Imports VelneZa

''' <summary>
''' Anzeige Dokumentdetails Registerkarte Patentansicht
''' </summary>
Partial Public Class FormPatentView
    Inherits RentaRia.InavBaseForm

    ' stores most recent FullTextInfo sent to textbox

    'used to download PDF

#Region "New Read not Relevant Enums"

    ''' <summary>
    ''' Moves the mosaic and the single-image view to the same page so the two views stay in step.
    ''' </summary>
    Private Sub INVOKE_SetActImage(ByVal page As Integer)
        Try
            picMosaic.SetActImagePosition(page)
            picImage.SetActImagePosition(page)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub


#End Region

#Region "Public Methods"

    ''' <summary>
    ''' The family members are updated whenever the form is visible, but the button is changed only
    ''' when inMemId is the member being shown. Not-relevant takes priority over read, so
    ''' isRead=True with isNotRel=True shows the not-relevant state.
    ''' </summary>
    Public Sub SetReadNotRel(ByVal inMemId As Long, ByVal isRead As Boolean, ByVal isNotRel As Boolean)
        ' sets Read and NotRel status of Memid
        If Me.Visible Then
            SetMemStat(inMemId, isRead, isNotRel)
        End If
        ' Leaves here for other members or a hidden form, so a status change for another family
        ' member does not overwrite the current button.
        If meMemId <> inMemId OrElse Me.Visible = False Then
            Exit Sub
        End If
        If isNotRel Then
            btnReadNotRel.ReadState = VelneZa.SipPatentMember.ReadStatus.notrelevant
            btnReadNotRel.Image = My.Resources.NotRel_13
            btnReadNotRel.Text = LngSelect.ExtendedInterface.NotRelevant
        ElseIf isRead Then
            btnReadNotRel.ReadState = VelneZa.SipPatentMember.ReadStatus.read
            btnReadNotRel.Image = My.Resources.Read_13
            btnReadNotRel.Text = LngSelect.ExtendedInterface.Read
        Else
            btnReadNotRel.ReadState = VelneZa.SipPatentMember.ReadStatus.unread
            btnReadNotRel.Image = My.Resources.Unread_13
            btnReadNotRel.Text = LngSelect.ExtendedInterface.UnRead
        End If
    End Sub

    ''' <summary>
    ''' Every family member sharing inMemId gets the same status, because one MemId can cover
    ''' several DocIds in meFamily. The table is redrawn only if at least one member matched.
    ''' </summary>
    Private Sub SetMemStat(ByVal inMemId As Long, ByVal isRead As Boolean, ByVal isNotRel As Boolean)
        Dim reload As Boolean = False
        ' seek members with MemId and switch their Stat
        For Each pat As VelneZa.SipPatentMember In meFamily.Values
            If pat.MemId = inMemId Then
                reload = True
                If isNotRel Then
                    pat.ReadStat = VelneZa.SipPatentMember.ReadStatus.notrelevant
                ElseIf isRead Then
                    pat.ReadStat = VelneZa.SipPatentMember.ReadStatus.read
                Else
                    pat.ReadStat = VelneZa.SipPatentMember.ReadStatus.unread
                End If
            End If

        Next
        If reload Then
            UpdateFamilyTable()
        End If
    End Sub

    ''' <summary>
    ''' Inverse of the mapping in SetReadNotRel. Not-relevant reports both flags True, so passing
    ''' the results straight back to SetReadNotRel restores the same state.
    ''' </summary>
    Public Sub GetReadStat(ByRef isRead As Boolean, ByRef isNotRel As Boolean)
        If btnReadNotRel.ReadState = VelneZa.SipPatentMember.ReadStatus.notrelevant Then
            isRead = True
            isNotRel = True
        ElseIf btnReadNotRel.ReadState = VelneZa.SipPatentMember.ReadStatus.read Then
            isRead = True
            isNotRel = False
        Else
            isRead = False
            isNotRel = False
        End If
    End Sub


#End Region

#Region "NEW DOWNLOAD and ROTATION HANDLER"

    ''' <summary>
    ''' Re-raises the change with the originating view as first argument so listeners can tell the
    ''' single image from the mosaic.
    ''' </summary>
    Private Sub picImage_ActiveImageChanged(ByVal actImg As System.Drawing.Image, ByVal imgPos As Integer) Handles picImage.ActiveImageChanged
        Try
            RaiseEvent ImagePositionChanged(picImage, imgPos)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    Private Sub picMosaic_ActiveImageChanged(ByVal actImg As System.Drawing.Image, ByVal imgPos As Integer) Handles picMosaic.ActiveImageChanged
        Try
            RaiseEvent ImagePositionChanged(picMosaic, imgPos)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Only the single-image view forwards rotations, passing the new RotateFlipType with the page
    ''' index.
    ''' </summary>
    Private Sub picImage_ImageRotationChanged(ByVal newImg As System.Drawing.Image, ByVal imgPos As Integer, ByVal rotation As System.Drawing.RotateFlipType) Handles picImage.ImageRotationChanged
        Try
            RaiseEvent ImageRotationChanged(picImage, imgPos, rotation)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Initialize large version of figure
    ''' </summary>
    Private Sub picImage_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles picImage.DoubleClick
        ' Opening the big figure runs on a new thread; Start is called without an argument, so the
        ' thread method receives nothing.
        Dim thStart As New ParameterizedThreadStart(AddressOf picImage_DoubleClick_INVOKE)
        Dim thRun As New Thread(thStart)
        thRun.Start()
    End Sub

    ''' <summary>
    ''' Parameterless delegate used to wrap the lambda handed to Invoke below.
    ''' </summary>
    Private Delegate Sub fqDgt()

    Private Sub picImage_DoubleClick_INVOKE()
        ' The lock is held until the UI-thread call returns, so overlapping double clicks open the
        ' figure one after another rather than at once.
        SyncLock ImageLockObj
            If Me.InvokeRequired Then
                Me.Invoke(New fqDgt(
                    Sub()
                        MeGlob.Glob1.OpenBigFig(picImage.ActImagePosition, picImage)
                    End Sub))
            Else
                MeGlob.Glob1.OpenBigFig(picImage.ActImagePosition, picImage)
            End If
        End SyncLock
    End Sub

#End Region

#Region "FTLG"
    Private Sub btnFTLG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFTLG.Click
        ' Drops the language menu down below the button: with a button 24 pixels high, the menu's
        ' top-left corner sits at (0, 24) in button coordinates.
        btnFTLG.ContextMenuStrip.Show(btnFTLG, New System.Drawing.Point(0, btnFTLG.Height))
    End Sub

    Private Sub contextMenuStripFTLG_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles contextMenuStripFTLG.ItemClicked
        Dim itm As ToolStripItem = e.ClickedItem
        ' The menu item's caption is the language code sent to the server; the button caption
        ' changes before the Try, so it updates even when no ViewHandler exists or the load fails.
        Dim lang As String = itm.Text
        btnFTLG.Text = itm.Text
        Try
            If MeGlob.Glob1.ViewHandler IsNot Nothing Then
                ' The scroll position is saved before the full text is reloaded.
                meScrollPos = txtPatentInfo.ScrollPosition
                ' The item "auto", in any letter case, is sent as an empty language.
                If lang.ToLower = "auto" Then
                    MeGlob.Glob1.ViewHandler.LoadFullTextFromServer("", True)
                Else
                    MeGlob.Glob1.ViewHandler.LoadFullTextFromServer(lang, True)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    Private Sub btnDocComment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDocComment.Click
        Try
            ' Raises the event only when the current document is part of the loaded family.
            If (meFamily.ContainsKey(meDocId)) Then
                RaiseEvent ButtonClick(ButtonClickType.DocComment, meFamily(meDocId))
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    Private Sub btnSgtAssign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSgtAssign.Click
        Try
            RaiseEvent ButtonClick(ButtonClickType.SgtAssign, meFamily(meDocId))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

#End Region

#Region "Navigation"

    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        Try
            ' The loading indicator is hidden before moving. The workflow history further down
            ' reads meDocId after MoveBackward, so it loads the history of the document now shown.
            HostLoadingCircle.Visible = False

            If meFamily.ContainsKey(meDocId) Then
                Me.MoveBackward(True)
            End If
            ' The family chart is disabled after any move.
            If Not _familyChart Is Nothing Then _familyChart.DisableAll()

            ' History is reloaded only when the workflow window, its history and a task item all
            ' exist.
            If (Not m_workFlowWindow Is Nothing AndAlso Not m_workFlowHistory Is Nothing AndAlso Not m_TaskItem Is Nothing) Then
                m_workFlowHistory.Load(meDocId, m_TaskItem.TaskId)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try

    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        Try
            HostLoadingCircle.Visible = False

            ' Unlike btnUp, moving forward also re-enables dropping onto the text box.
            Me.txtPatentInfo.AllowDrop = True
            If meFamily.ContainsKey(meDocId) Then
                Me.MoveForward(True)
            End If
            If Not _familyChart Is Nothing Then _familyChart.DisableAll()

            If (Not m_workFlowWindow Is Nothing AndAlso Not m_workFlowHistory Is Nothing AndAlso Not m_TaskItem Is Nothing) Then
                m_workFlowHistory.Load(meDocId, m_TaskItem.TaskId)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Cycles unread to read to notrelevant. Notrelevant, and any other input, yields the
    ''' enumeration's zero value, because newReadStatus starts at that default and only the three
    ''' listed cases assign it.
    ''' </summary>
    Public Function GetNextReadStatus(ByVal ReadStatusIn As VelneZa.SipPatentMember.ReadStatus) As VelneZa.SipPatentMember.ReadStatus
        Dim newReadStatus As VelneZa.SipPatentMember.ReadStatus
        Select Case ReadStatusIn
            Case VelneZa.SipPatentMember.ReadStatus.unread
                newReadStatus = VelneZa.SipPatentMember.ReadStatus.read
                Exit Select
            Case VelneZa.SipPatentMember.ReadStatus.read
                newReadStatus = VelneZa.SipPatentMember.ReadStatus.notrelevant
                Exit Select
            Case VelneZa.SipPatentMember.ReadStatus.notrelevant
                newReadStatus = 0
                Exit Select
        End Select
        Return newReadStatus
    End Function

    Private Sub btnReadNotRel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadNotRel.Click
        ' The next state is worked out from the state stored on the button, not from the family
        ' member.
        Dim readStatus As VelneZa.SipPatentMember.ReadStatus = GetNextReadStatus(btnReadNotRel.ReadState)
        OnAdvanceReadStatus(readStatus)
    End Sub

    ''' <summary>
    ''' Returns at once when meDocId is 0. Otherwise it sets the button's state, image and caption,
    ''' then updates the citation tree and raises ButtonClick with the matching type.
    ''' </summary>
    Public Sub OnAdvanceReadStatus(ByVal newReadState As VelneZa.SipPatentMember.ReadStatus)
        Try
            If meDocId = 0 Then Return
            ' Created on first use, so the later status calls always have an object.
            If citTree Is Nothing Then citTree = New CitationTree_Itf
            btnReadNotRel.ReadState = newReadState
            Select Case newReadState
                Case VelneZa.SipPatentMember.ReadStatus.read
                    btnReadNotRel.Image = My.Resources.Read_13
                    btnReadNotRel.Text = LngSelect.My.Resources.strings.read
                    ' The citation tree is told of the change only when its getStatus is set.
                    If citTree.getStatus IsNot Nothing Then citTree.changeStatus(meDocId, VelneZa.SipPatentMember.ReadStatus.read)
                    ' No ButtonClick event is raised when the current document is not in meFamily,
                    ' but the button has already changed.
                    If meFamily.ContainsKey(meDocId) Then
                        RaiseEvent ButtonClick(ButtonClickType.Read, meFamily(meDocId))
                    End If
                Case VelneZa.SipPatentMember.ReadStatus.notrelevant
                    btnReadNotRel.Image = My.Resources.NotRel_13
                    btnReadNotRel.Text = LngSelect.My.Resources.strings.notRelevant
                    If citTree.getStatus IsNot Nothing Then citTree.changeStatus(meDocId, VelneZa.SipPatentMember.ReadStatus.notrelevant)
                    If meFamily.ContainsKey(meDocId) Then
                        RaiseEvent ButtonClick(ButtonClickType.NotRel, meFamily(meDocId))
                    End If
                Case VelneZa.SipPatentMember.ReadStatus.unread
                    btnReadNotRel.Image = My.Resources.Unread_13
                    btnReadNotRel.Text = LngSelect.My.Resources.strings.unread
                    If citTree.getStatus IsNot Nothing Then citTree.changeStatus(meDocId, VelneZa.SipPatentMember.ReadStatus.unread)
                    If meFamily.ContainsKey(meDocId) Then
                        RaiseEvent ButtonClick(ButtonClickType.UnRead, meFamily(meDocId))
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    Private Sub SetControlEnabled(ByVal ctrl As Control, ByVal isEnabled As Boolean)
        ctrl.Enabled = isEnabled
    End Sub
    ''' <summary>
    ''' A fixed mouse state of down or none keeps the button looking pressed or released, apart from
    ''' hover.
    ''' </summary>
    Private Sub SetButtonCheck(ByVal btn As Common.Controls.SipToolStripButtonControl, ByVal isChecked As Boolean)
        If isChecked = True Then
            btn.FixedMStat = Common.Controls.Constants.MouseState.down
            btn.SetChecked(True, False)
        Else
            btn.FixedMStat = Common.Controls.Constants.MouseState.none
            btn.SetChecked(False, False)
        End If
    End Sub

    Private Sub txtPatentInfo_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtPatentInfo.MouseWheel
        Try
            ' The scrollbar is recomputed only when the wheel changed the zoom, which is cached in
            ' _zoomFactor.
            If Not _zoomFactor = txtPatentInfo.ZoomFactor Then
                _zoomFactor = txtPatentInfo.ZoomFactor
                txtPatentInfo.UpdateScrollbarAfterResize()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    Private Sub txtPatentInfo_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles txtPatentInfo.LinkClicked
        Try
            Dim LinkName As String = e.LinkText
            Dim linkUri As Uri = Nothing
            ' Link text that is not an absolute URI is tried again with an http scheme in front.
            If Not Uri.TryCreate(LinkName, UriKind.Absolute, linkUri) Then
                Uri.TryCreate("http://" & LinkName, UriKind.Absolute, linkUri)
            End If
            ' Only http, https and mailto URIs are passed to the shell. A local path such as C:\x
            ' parses as a file URI and is ignored.
            If linkUri IsNot Nothing AndAlso
               (linkUri.Scheme = Uri.UriSchemeHttp OrElse
                linkUri.Scheme = Uri.UriSchemeHttps OrElse
                linkUri.Scheme = Uri.UriSchemeMailto) Then
                System.Diagnostics.Process.Start(linkUri.OriginalString)
            End If
        Catch ex As Exception
            MsgBox("Error in handler txtPatentInfo.LinkClicked: " & ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub LabelDocNo_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelDocNo.MouseDown
        Try
            ' A left click opens the document page in the browser; any other button, right or
            ' middle, opens the document-number menu.
            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                StartBrowser(meDocId)
            Else
                ShowDocNoMenu()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    Private Sub picDownloadPDF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picDownloadPdf.Click
        Try
            ' A new ImageDownload replaces m_pdfDownload on each click. The wait cursor stays
            ' until the download raises PDFDownloadReadyOrFailed.
            Dim cMem As VelneZa.SipPatentMember = meFamily(meDocId)
            m_pdfDownload = New ImageDownload(cMem.CC, cMem.DocNo, cMem.KD)
            picDownloadPdf.Cursor = Cursors.WaitCursor
            m_pdfDownload.StartDownloadSinglePDF(cMem.DocId, True)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try

    End Sub

    ''' <summary>
    ''' The ready-or-failed event may come from another thread, so the cursor reset is marshalled to
    ''' the UI thread when needed.
    ''' </summary>
    Private Sub OnPDFDwonloadReady() Handles m_pdfDownload.PDFDownloadReadyOrFailed
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(
                Sub()
                    ResetWaitCursor()
                End Sub))
        Else
            ResetWaitCursor()
        End If

    End Sub

    ''' <summary>
    ''' Both cursors go back to Hand, whichever of the two started the download.
    ''' </summary>
    Private Sub ResetWaitCursor()
        picDownloadPdf.Cursor = Cursors.Hand
        txtPatentInfo.Cursor = Cursors.Hand
    End Sub

    Private Sub itmEMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' Subject is country code plus document number of the current member. In the body the
            ' viewer link's ?, & and = are percent-encoded so they are not read as separators of
            ' the mailto query.
            System.Diagnostics.Process.Start("mailto:?Subject=interesting patent: " & meFamily(meDocId).CC & meFamily(meDocId).DocNo & _
                          "&Body=http://www.patentportal.example/13_Data/PatentViewer.aspx%3Ftyp=1%26ff=%26d=" & meDocId.ToString)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try

    End Sub

    Private Sub picLegStat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picLegStat.Click
        Try
            ' Uses the member id, not the document id, for the legal status page.
            ShowLegalStatus(meMemId)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try

    End Sub

    Private Sub btnHLMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHLMenu.Click
        ShowHighlightingMenu()
    End Sub
    Private Sub btnKeywordsMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKeywordsMenu.Click
        ShowKeyWords()
    End Sub

    ''' <summary>
    ''' Start highlighting menu
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ShowHighlightingMenu()
        If Me.Parent Is Nothing Then
            Schema.Default.ShowDialog(False)
        Else
            'Ermoeglicht das Positionieren des Dialogs zentriert zu diesem Dialog.
            Schema.Default.ShowDialog(False, Me.Parent)
        End If
    End Sub

    ''' <summary>
    ''' Start KeyWords
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ShowKeyWords()
        ' Hands the four sections of the current full text (title, abstract, claims, description)
        ' to the keyword dialog before showing it.
        KeyWords_Itf.SetText(meFullText.GetText(FullTextType.Title), meFullText.GetText(FullTextType.Abstract), meFullText.GetText(FullTextType.Claims), meFullText.GetText(FullTextType.Description))
        KeyWords_Itf.ShowDialog()
    End Sub

    ''' <summary>
    ''' Bearbeitet alle Links.
    ''' </summary>
    ''' <param name="l">Der angeklickte Link.</param>
    ''' <remarks></remarks>
    Private Sub txtPatentInfo_SipLinkClicked(ByVal l As Link) Handles txtPatentInfo.SipLinkClicked
        ' Dispatches on the link's runtime type: DocIdLink, MemStatLink, SectionLink or SortLink.
        ' Other link types do nothing.
        Try
            ' The current zoom is cached first, so the wheel handler does not redo the scrollbar
            ' for a zoom it has already seen.
            _zoomFactor = txtPatentInfo.ZoomFactor
            If TypeOf l Is DocIdLink Then
                Dim dlnk As DocIdLink = CType(l, DocIdLink)
                ' A DocIdLink's flags are tested in order: legal status, PDF, document links. Only
                ' when none is set is it treated as a jump to another patent.
                If dlnk.IsLs Then
                    ShowLegalStatus(meFamily(dlnk.DocId).MemId)
                ElseIf dlnk.IsPdf Then
                    Dim cMem As VelneZa.SipPatentMember = meFamily(dlnk.DocId)
                    Dim docId As Long = cMem.DocId

                    'DownloadPDF laeuft ueber die ImageDownload Klasse ab.
                    m_pdfDownload = New ImageDownload(cMem.CC, cMem.DocNo, cMem.KD)
                    txtPatentInfo.Cursor = Cursors.WaitCursor
                    m_pdfDownload.StartDownloadSinglePDF(cMem.DocId, True)

                ElseIf dlnk.IsDocLink Then
                    ShowDocLinks(dlnk.DocId)
                Else
                    ' The three search buttons are disabled during the switch.
                    SetSearchButtonEnabled(False, Me.btnInvToSearch)
                    SetSearchButtonEnabled(False, Me.btnAppToSearch)
                    SetSearchButtonEnabled(False, Me.btnIPCToSearch)

                    ' Runs before meDocId changes, so leaving acts on the patent being left.
                    OnLeavePatent(True)

                    ' hier Link zu anderem Patent geklickt
                    meDocId = dlnk.DocId
                    meMemId = meFamily(meDocId).MemId
                    ' Each switch gets a new ViewHandlerID, which is passed to SwitchPatent
                    ' together with the new ids.
                    MeGlob.Glob1.ViewHandlerID += 1
                    HostLoadingCircle.Visible = False
                    ' Task-item status buttons are cleared so the new patent starts with none
                    ' checked.
                    For Each c As Control In pnlTaskItemCtrls.Controls
                        If TypeOf (c) Is TaskItemStatButton Then
                            CType(c, TaskItemStatButton).SetChecked(False, False)
                        End If
                    Next
                    MeGlob.Glob1.ViewHandler.SwitchPatent(meDocId, meMemId, MeGlob.Glob1.ViewHandlerID)
                    tabAddFld.LoadAddFieldValues(meDocId)
                    ClearDocCommentStatus()
                    If meFamily.ContainsKey(meDocId) Then
                        RaiseEvent PatentChange(meFamily(meDocId))
                    End If
                End If
            ElseIf TypeOf l Is MemStatLink Then
                ' Status links cycle research-task status in ResearchTask mode and member read
                ' status in Regular mode; other start modes ignore them.
                If VelneZa.User.Login.StartMode = VelneZa.User.InavStartType.ResearchTask Then
                    SwitchReserchTaskStat(CType(l, MemStatLink).DocId)
                ElseIf VelneZa.User.Login.StartMode = VelneZa.User.InavStartType.Regular Then
                    Dim sl As MemStatLink = CType(l, MemStatLink)
                    SwitchMemStat(sl)
                End If
            ElseIf TypeOf l Is SectionLink Then
                Dim sl As SectionLink = CType(l, SectionLink)
                ' The scroll position is saved before the section is expanded or collapsed and the
                ' text redrawn.
                meScrollPos = txtPatentInfo.ScrollPosition
                meFullText.SwitchExpanded(sl.Type)
                UpdateFulltext(meFullText)
            ElseIf TypeOf l Is SortLink Then
                meLastSortCol = CType(l, SortLink).Sort
                Dim direction As System.Windows.Forms.SortOrder
                ' Add-field columns are keyed by their AddFieldId, other columns by the column's
                ' integer value, so each keeps its own direction.
                If meLastSortCol = Column.AddField Then
                    direction = GetSortOrder(CType(l, AddFieldSortLink).AddFieldId)
                Else
                    direction = GetSortOrder(CType(meLastSortCol, Integer))
                End If

                ' The column and direction are stored on the ViewHandler before it redraws the
                ' family table.
                MeGlob.Glob1.ViewHandler.LastSortCol = meLastSortCol
                MeGlob.Glob1.ViewHandler.LastSortDirection = direction
                MeGlob.Glob1.ViewHandler.UpdateFamilyTable(meLastSortCol, direction)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Cycles the clicked member from unread to read to notrelevant and back to unread. It copies
    ''' the result to every family member with the same MemId and redraws the table, then uploads it
    ''' to the server and notifies the search. IsNotRel is tested first, so a member flagged both
    ''' ways goes to unread.
    ''' </summary>
    Private Sub SwitchMemStat(ByVal sl As MemStatLink)
        ' seek selected member in Family-list
        If meFamily.ContainsKey(sl.DocId) Then
            Dim pat As VelneZa.SipPatentMember = meFamily(sl.DocId)
            ' switch state of patent[in] and all others with same memid
            If pat.IsNotRel Then
                pat.ReadStat = VelneZa.SipPatentMember.ReadStatus.UNREAD
            ElseIf pat.IsRead Then
                pat.ReadStat = VelneZa.SipPatentMember.ReadStatus.notrelevant
            Else
                pat.ReadStat = VelneZa.SipPatentMember.ReadStatus.READ
            End If
            ' now set all other members of same fam to same stat
            For Each fmem As VelneZa.SipPatentMember In meFamily.Values
                If fmem.MemId = pat.MemId Then
                    fmem.ReadStat = pat.ReadStat
                End If
            Next
            ' The read button is refreshed only when the changed member is the one on display.
            If pat.MemId = meMemId Then
                ' reload Read Stat of this patent in the read/notrel-button
                SetReadNotRel(meMemId, pat.IsRead, pat.IsNotRel)
            End If
            UpdateFamilyTable()
            ' change at server
            Dim memstat As New VelneZa.ServerMemStat
            ' The server is updated after the local members, so the table already shows the new
            ' state.
            memstat.SetMemStat(pat.MemId, pat.ReadStat)
            memstat.Upload()
            ' and inform search that MemStat is changed
            MeGlob.Glob1.Search.PatView_MemStatChanged(pat.MemId, pat.ReadStat)
        End If
    End Sub

    ''' <summary>
    ''' Toggles the direction per key: the first request for key 3 gives Ascending, the second
    ''' Descending, the third Ascending again.
    ''' </summary>
    Private Function GetSortOrder(ByVal sortId As Integer) As System.Windows.Forms.SortOrder
        If Not mSortOrder.ContainsKey(sortId) Then
            mSortOrder.Add(sortId, SortOrder.Ascending)
        ElseIf mSortOrder.Item(sortId) = SortOrder.Ascending Then
            mSortOrder.Item(sortId) = SortOrder.Descending
        Else
            mSortOrder.Item(sortId) = SortOrder.Ascending
        End If
        Return mSortOrder.Item(sortId)
    End Function


    ''' <summary>
    ''' Takes the link template from the server options and replaces {LG} with the interface
    ''' language and {memid} with the member id; with memId 42 the {memid} placeholder becomes 42.
    ''' </summary>
    Private Sub ShowLegalStatus(ByVal memId As Long)
        Try
            Dim linkStr As String
            linkStr = MeGlob.Glob1.ServerOptions.ValStr("G_Lnk_LegStatInfo")
            linkStr = linkStr.Replace("{LG}", LngSelect.ExtendedInterface.Language)
            linkStr = linkStr.Replace("{memid}", memId.ToString)
            System.Diagnostics.Process.Start(linkStr)
        Catch ex As Exception
            MsgBox("Error in function ShowLegalStatus: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub StartBrowser(ByVal docId As Long)
        Try
            System.Diagnostics.Process.Start(GetTaldeMexLink(docId))
        Catch ex As Exception
            MsgBox("Error in function StartBrowser: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' The document page link is built by appending docId as the d parameter.
    ''' </summary>
    Private Function GetTaldeMexLink(ByVal docId As Long) As String
        Return "http://www.patentportal.example/13_Data/PatentViewer.aspx?typ=1&ff=&d=" & docId.ToString
    End Function

    ''' <summary>
    ''' Depth-first search through the control tree: a ToolStrip's own items are checked before its
    ''' child controls, the first exact, case-sensitive name match wins, and tsCtrl is left
    ''' untouched when nothing matches.
    ''' </summary>
    Private Function LookupToolStripControl(ByVal SearchedButNotNecessaryUniqueName As String, ByVal ctrlContainer As Control, ByRef tsCtrl As ToolStripItem) As Boolean
        Dim bFound As Boolean = False
        If TypeOf ctrlContainer Is ToolStrip Then
            Dim toolStrip As ToolStrip = CType(ctrlContainer, ToolStrip)
            For Each btn As ToolStripItem In toolStrip.Items
                If btn.Name.Equals(SearchedButNotNecessaryUniqueName) = True Then
                    tsCtrl = btn
                    bFound = True
                    Exit For
                End If
            Next
        End If
        If Not bFound Then
            For Each ctrl As Control In ctrlContainer.Controls
                If LookupToolStripControl(SearchedButNotNecessaryUniqueName, ctrl, tsCtrl) Then
                    bFound = True
                    Exit For
                End If
            Next
        End If
        Return bFound
    End Function

    Private Function GetControl(ByVal inControl As String, ByRef outCtrl As Control) As Boolean
        ' Searches all nested controls and returns the first match; outCtrl is left unchanged when
        ' none is found.
        Dim sc() As Control = Me.Controls.Find(inControl, True)
        If sc.Length > 0 Then
            outCtrl = sc(0)
            Return True
        Else
            Return False
        End If
    End Function
End Class
