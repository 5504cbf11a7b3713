' Keeps the patent view's controls in step with background work and user clicks. Background
' callers pass a TextChangeValue that names a control. Wrappers send it through DoInvoke to the UI
' thread, and the INVOKE_ methods then look the control up by name with GetControl. The current
' document and member (meDocId, meMemId) and the family members in meFamily are shared by all
' handlers. Link clicks and toolbar buttons change them, status changes redraw the family table,
' and the ButtonClick, PatentChange and MemStatChanged events report each change to the host.
' Splitter positions are loaded into and saved from the user options.
Imports SIP
Imports VelneZa
Imports System.Diagnostics
Imports CommentHistory
Imports LngSelect
Imports SipImageDownload
Imports DocDataDownload
Imports IxsaLix.Diagnostics
Imports GlobDefinitions
Imports IxsaLix.Types
Imports System.Drawing
Imports SIPCitationTree
Imports IxsaLix.Controls
Imports DocumentLinkBrowser
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows.Forms
Imports IxsaLix.Forms

Partial Public Class FormPatentView
    Inherits SipSimpleForm

    ''' <summary>
    ''' Loads the RTF in t.Text into the named control. A SipFlatTextBox is first emptied of text,
    ''' links and markers, so ranges from the previous document cannot point into the new text. It
    ''' then gets document links, icon links, caption markers and its saved scroll position.
    ''' </summary>
    Private Sub INVOKE_SetRTF(ByVal t As TextChangeValue)
        Try
            Dim ctrl As Control = Nothing
            If GetControl(t.Control, ctrl) Then
                If TypeOf ctrl Is SipFlatTextBox Then
                    Dim fb As SipFlatTextBox = CType(ctrl, SipFlatTextBox)
                    fb.Clear()
                    fb.Links.Clear()
                    fb.AdditionalMarker.Clear()
                    fb.Rtf = t.Text
                    'Add Family
                    If meFullText.GetExpanded(FullTextType.Family) Then
                        For Each mem As SipPatentMember In meFamily.Values
                            If Not t.Links.ContainsKey(mem.DocId) Then
                                t.Links.Add(New DocIdLink(mem.DocId, mem.FullName))
                            End If
                        Next
                    End If
                    ' SetLinkPositions must run before AddLsPdfLinks, because the icon links are
                    ' placed from the Start and End values it computes for the name links.
                    If t.Links.Count > 0 Then
                        For Each l As SipFlatTextBox.Link In t.Links.Values
                            fb.Links.Add(l)
                        Next
                        fb.SetLinkPositions()
                        AddLsPdfLinks(fb)
                    End If
                    AddAdditionalMarker(fb)
                    ' meScrollPos holds the position saved before a reload, such as a language
                    ' switch or a section toggle, so the reader stays at the same place in the
                    ' text.
                    fb.SetScrollOptions(meScrollPos, False)
                    fb.UpdateScrollBarMarker()
                    fb.SetTrackBarVisible()
                    ' Setting ZoomFactor to 1.0 first turns the next assignment into a change even
                    ' when _zoomFactor equals the current value, so the zoom saved in
                    ' INVOKE_ClearControl is applied again to the new text.
                    If fb.Name.ToLower = "txtpatentinfo" Then
                        fb.ZoomFactor = 1.0
                        fb.ZoomFactor = _zoomFactor
                        fb.UpdateScrollbarAfterResize()
                    End If
                ElseIf TypeOf ctrl Is RichTextBox Then
                    Dim frtf As RichTextBox = CType(ctrl, RichTextBox)
                    frtf.Rtf = t.Text
                End If
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' For each DocIdLink, adds a MemStatLink over the status cell in front of the name and up to
    ''' three icon links after it. Which icons get links depends on the visible columns in the
    ''' "PatViewColVisibleList" server option. New links are collected in tmpList and added only
    ''' after the loop, because fb.Links is being enumerated.
    ''' </summary>
    Private Sub AddLsPdfLinks(ByVal fb As SipFlatTextBox)
        Dim tmpList As New List(Of SipFlatTextBox.Link)
        Dim opt As New ServerOptionList(Glob.ServerOptions, "PatViewColVisibleList")
        Dim OptList As ServerOptionList.SvrOpt() = opt.GetOptionList()
        For Each l As SipFlatTextBox.Link In fb.Links.Values
            If TypeOf l Is DocIdLink Then
                Dim docIdL As DocIdLink = CType(l, DocIdLink)
                Dim memStat As New MemStatLink(docIdL.DocId)
                ' The three flags select the kind of link: legal status, PDF, or the third kind,
                ' which txtPatentInfo_SipLinkClicked reads back as IsLs, IsPdf and IsDocLink.
                Dim LsLink As New DocIdLink(docIdL.DocId, "", True, False, False)
                Dim pdfLink As New DocIdLink(docIdL.DocId, "", False, True, False)
                Dim DocCmtLink As New DocIdLink(docIdL.DocId, "", False, False, True)
                ' Each visible icon takes a two-character link range, and the next icon starts six
                ' characters further on. For a name ending at 100 with all three columns shown,
                ' the ranges are 101-102, 107-108 and 113-114; a hidden column shifts the later
                ' icons forward.
                Dim currPos As Integer = l.End + 1
                If meFamily.ContainsKey(docIdL.DocId) Then
                    LsLink.ToolTip = SipPatentMember.GetLsName(meFamily(docIdL.DocId).LegalStatus)
                End If
                ' The status cell sits two characters before the name, or four when the family
                ' table has an icon column. For a name starting at 50, the status link covers
                ' 48-49, or 46-47 with the icon column.
                memStat.Start = l.Start - IIf(FamilyRTFTable.FamilyHasIcon(meFamily), 4, 2)
                memStat.End = memStat.Start + 1
                tmpList.Add(memStat)
                If FamilyRTFTable.ColumnVisible(OptList, Column.LsIco) Then
                    LsLink.Start = currPos
                    LsLink.End = LsLink.Start + 1
                    currPos = currPos + 6
                    tmpList.Add(LsLink)
                End If
                If FamilyRTFTable.ColumnVisible(OptList, Column.PdfIco) Then
                    pdfLink.Start = currPos
                    pdfLink.End = pdfLink.Start + 1
                    currPos = currPos + 6
                    tmpList.Add(pdfLink)
                End If
                If FamilyRTFTable.ColumnVisible(OptList, Column.CmtIco) Then
                    DocCmtLink.Start = currPos
                    DocCmtLink.End = DocCmtLink.Start + 1
                    currPos = currPos + 6
                    tmpList.Add(DocCmtLink)
                End If

            End If
        Next
        For Each l As SipFlatTextBox.Link In tmpList
            fb.Links.Add(l)
        Next
    End Sub

    ''' <summary>
    ''' Adds the current document's full name as a blue marker, and each section caption shown as a
    ''' black marker. The caption ends in "[-]" when the section is expanded and "[+]" when it is
    ''' collapsed.
    ''' </summary>
    Private Sub AddAdditionalMarker(ByVal fb As SipFlatTextBox)
        Try
            If meFamily.ContainsKey(meDocId) Then
                Dim marker As New SipFlatTextBox.AddMarker(meFamily(meDocId).FullName, Color.Blue)
                fb.AdditionalMarker.Add(marker)
            End If
            ' Sections are looked up by index from 1 to Count, and Contains skips indexes that
            ' have no section.
            For x = 1 To meFullText.Count
                If meFullText.Contains(x) AndAlso meFullText.GetSection(x).ShowCaption Then
                    Dim caption As String = meFullText.GetSection(x).Caption + IIf(meFullText.GetSection(x).Expanded, "[-]", "[+]")
                    Dim marker As New SipFlatTextBox.AddMarker(caption, Color.Black)
                    fb.AdditionalMarker.Add(marker)
                End If
            Next
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the clear request to the UI thread. Before the form's handle exists, DoInvoke drops
    ''' it.
    ''' </summary>
    Private Sub ClearControl(ByVal t As TextChangeValue)
        DoInvoke(New MethodInvoker(Sub() INVOKE_ClearControl(t)))
    End Sub

    ''' <summary>
    ''' Resets the named control according to its type. Drop-down buttons lose their items, show
    ''' t.Text and are disabled until new items arrive; controls of other types just get t.Text.
    ''' </summary>
    Private Sub INVOKE_ClearControl(ByVal t As TextChangeValue)
        Try
            Dim ctrl As Control = Nothing
            If GetControl(t.Control, ctrl) Then
                If TypeOf ctrl Is SipDropDownButton Then
                    Dim btn As SipDropDownButton = CType(ctrl, SipDropDownButton)
                    btn.Items.Clear()
                    btn.Text = t.Text
                    btn.Enabled = False
                ElseIf ctrl Is pnlDocNoIco Then
                    pnlDocNoIco.Image = Nothing
                ElseIf TypeOf ctrl Is SipFlatTextBox Then
                    Dim fb As SipFlatTextBox = CType(ctrl, SipFlatTextBox)
                    ' The zoom of the main text box is saved before its text is replaced, so
                    ' INVOKE_SetRTF can restore it after the next load.
                    If fb.Name.ToLower = "txtpatentinfo" Then
                        _zoomFactor = fb.ZoomFactor
                    End If
                    fb.Text = t.Text
                    fb.Links.Clear()
                    ' Recomputes link positions on the now empty list so that no old clickable
                    ' ranges remain.
                    fb.SetLinkPositions()
                ElseIf TypeOf ctrl Is IxsaLix.Controls.MosaicView Then
                    ClearMosaic(CType(ctrl, IxsaLix.Controls.MosaicView))
                ElseIf TypeOf ctrl Is IxsaLix.Controls.MultipageImage Then
                    ImageControlHandler.ClearMultipageImage(CType(ctrl, IxsaLix.Controls.MultipageImage))
                ElseIf TypeOf ctrl Is IxsaLix.Controls.SipProgressBar Then
                    ImageControlHandler.ClearImageProgress(prgImg)
                Else
                    ctrl.Text = t.Text
                End If
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' DoInvoke uses BeginInvoke, so t.Text is filled later on the UI thread, not by the time this
    ''' method returns.
    ''' </summary>
    Private Sub GetControlText(ByVal t As TextChangeValue)
        DoInvoke(New MethodInvoker(Sub() INVOKE_GetControlText(t)))
    End Sub

    Private Sub INVOKE_GetControlText(ByVal t As TextChangeValue)
        Dim ctrl As Control = Nothing
        If GetControl(t.Control, ctrl) Then
            t.Text = ctrl.Text
        End If
    End Sub

    ''' <summary>
    ''' Locks the view object so the clear cannot overlap other code that holds the same lock while
    ''' working on its images.
    ''' </summary>
    Private Sub ClearMosaic(ByVal pic As IxsaLix.Controls.MosaicView)
        SyncLock pic
            pic.Images.Clear()
        End SyncLock
    End Sub

    Private Sub SetActImage(ByVal i As ImageChangeValue)
        SetActImage(CInt(i.Page))
    End Sub

    Private Sub SetActImage(ByVal page As Integer)
        DoInvoke(New MethodInvoker(Sub() INVOKE_SetActImage(page)))
    End Sub

    ''' <summary>
    ''' Moves both the mosaic and the single-image view to the same page, so the two stay in step.
    ''' </summary>
    Private Sub INVOKE_SetActImage(ByVal page As Integer)
        picMosaic.SetActImagePosition(page)
        picImage.SetActImagePosition(page)
    End Sub

    ''' <summary>
    ''' While the form is visible, updates the member's status in the family table. The Read and
    ''' NotRel toolbar buttons are changed only when inMemId is the member currently shown.
    ''' </summary>
    Public Sub SetReadNotRel(ByVal inMemId As Long, ByVal isRead As Boolean, ByVal isNotRel As Boolean)
        If Me.Visible Then SetMemStat(inMemId, isRead, isNotRel)
        If meMemId <> inMemId Then Return
        If Me.Visible Then
            SetButtonCheck(btnRead, isRead)
            SetButtonCheck(btnNotRel, isNotRel)
        End If
    End Sub

    ''' <summary>
    ''' Several family entries can share one MemId, and every match is updated. NotRel is always
    ''' stored together with Read. The table is redrawn only when at least one entry matched.
    ''' </summary>
    Private Sub SetMemStat(ByVal inMemId As Long, ByVal isRead As Boolean, ByVal isNotRel As Boolean)
        Dim changed As Boolean = False
        For Each mem As SipPatentMember In meFamily.Values
            If mem.MemId = inMemId Then
                changed = True
                If isNotRel Then
                    mem.Status = SipPatentMember.MemberStatus.Read Or SipPatentMember.MemberStatus.NotRel
                Else
                    If isRead Then
                        mem.Status = SipPatentMember.MemberStatus.Read
                    Else
                        mem.Status = SipPatentMember.MemberStatus.None
                    End If
                End If
            End If
        Next
        If changed Then UpdateFamilyTable()
    End Sub

    Public Sub GetStat(ByRef isRead As Boolean, ByRef isNotRel As Boolean)
        isRead = btnRead.Checked
        isNotRel = btnNotRel.Checked
    End Sub

    Private Sub picImage_ActiveImageChanged(ByVal actImg As System.Drawing.Image, ByVal imgPos As Integer) Handles picImage.ActiveImageChanged
        RaiseEvent ImagePositionChanged(picImage, imgPos)
    End Sub

    Private Sub picMosaic_ActiveImageChanged(ByVal actImg As System.Drawing.Image, ByVal imgPos As Integer) Handles picMosaic.ActiveImageChanged
        RaiseEvent ImagePositionChanged(picMosaic, imgPos)
    End Sub

    Private Sub picImage_ImageRotationChanged(ByVal newImg As System.Drawing.Image, ByVal imgPos As Integer, ByVal rotation As System.Drawing.RotateFlipType) Handles picImage.ImageRotationChanged
        RaiseEvent ImageRotationChanged(picImage, imgPos, rotation)
    End Sub

    Private Sub picImage_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles picImage.DoubleClick
        Glob.OpenBigFig(picImage.ActImagePosition)
    End Sub

    ''' <summary>
    ''' Saves the scroll position, then reloads the full text in the chosen language. "auto" is
    ''' passed as an empty language. Nothing happens when no view handler exists.
    ''' </summary>
    Private Sub btnFTLG_ItemSelected(ByVal sender As Object, ByVal key As Long) Handles btnFTLG.ItemSelected
        If Glob.ViewHandler Is Nothing Then Return
        meScrollPos = txtPatentInfo.ScrollPosition
        If btnFTLG.Text.ToLower = "auto" Then
            Glob.ViewHandler.LoadFullTextFromServer("", True)
        Else
            Glob.ViewHandler.LoadFullTextFromServer(btnFTLG.Text, True)
        End If
    End Sub

    Private Sub btnDocComment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDocComment.Click
        If meFamily.ContainsKey(meDocId) Then
            RaiseEvent ButtonClick(ButtonClickType.DocComment, meFamily(meDocId))
        End If
    End Sub

    ''' <summary>
    ''' CheckDocCmtChange runs before navigating away, so the current document's comment is handled
    ''' first. The Back event is raised only when the current document is in the family, and the
    ''' family chart is disabled after every navigation.
    ''' </summary>
    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        CheckDocCmtChange()
        HostLoadingCircle.Visible = False
        If meFamily.ContainsKey(meDocId) Then
            RaiseEvent ButtonClick(ButtonClickType.Back, meFamily(meDocId))
        End If
        If Not _familyChart Is Nothing Then
            _familyChart.DisableAll()
        End If
    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        CheckDocCmtChange()
        HostLoadingCircle.Visible = False
        txtPatentInfo.AllowDrop = True
        If meFamily.ContainsKey(meDocId) Then
            RaiseEvent ButtonClick(ButtonClickType.Forward, meFamily(meDocId))
        End If
        If Not _familyChart Is Nothing Then
            _familyChart.DisableAll()
        End If
    End Sub

    ''' <summary>
    ''' Checking Read sets the status to Read; unchecking clears both buttons and sets the status to
    ''' None, because NotRel is only kept together with Read. The citation tree is created on first
    ''' use and is updated only when getStatus returns something. The host gets CheckOn or CheckOff
    ''' for the current member.
    ''' </summary>
    Private Sub btnRead_CheckedChanged(ByVal newCheckState As Boolean) Handles btnRead.CheckedChanged
        If btnRead.Checked Then
            SetButtonCheck(btnRead, True)
            If citTree Is Nothing Then citTree = New SIPCitationTree.Itf()
            If Not citTree.getStatus Is Nothing Then
                citTree.changeStatus(meDocId, SipPatentMember.MemberStatus.Read)
            End If
            If meFamily.ContainsKey(meDocId) Then
                RaiseEvent ButtonClick(ButtonClickType.CheckOn, meFamily(meDocId))
            End If
        Else
            SetButtonCheck(btnNotRel, False)
            SetButtonCheck(btnRead, False)
            If citTree Is Nothing Then citTree = New SIPCitationTree.Itf()
            If Not citTree.getStatus Is Nothing Then
                citTree.changeStatus(meDocId, SipPatentMember.MemberStatus.None)
            End If
            If meFamily.ContainsKey(meDocId) Then
                RaiseEvent ButtonClick(ButtonClickType.CheckOff, meFamily(meDocId))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checking NotRel also checks Read and stores Read plus NotRel. Unchecking falls back to Read
    ''' or None, depending on whether Read is still checked.
    ''' </summary>
    Private Sub btnNotRel_CheckedChanged(ByVal newCheckState As Boolean) Handles btnNotRel.CheckedChanged
        If btnNotRel.Checked Then
            SetButtonCheck(btnNotRel, True)
            SetButtonCheck(btnRead, True)
            If citTree Is Nothing Then citTree = New SIPCitationTree.Itf()
            If Not citTree.getStatus Is Nothing Then
                citTree.changeStatus(meDocId, SipPatentMember.MemberStatus.Read Or SipPatentMember.MemberStatus.NotRel)
            End If
            If meFamily.ContainsKey(meDocId) Then
                RaiseEvent ButtonClick(ButtonClickType.NotRelOn, meFamily(meDocId))
            End If
        Else
            SetButtonCheck(btnNotRel, False)
            If citTree Is Nothing Then citTree = New SIPCitationTree.Itf()
            If Not citTree.getStatus Is Nothing Then
                If btnRead.Checked Then
                    citTree.changeStatus(meDocId, SipPatentMember.MemberStatus.Read)
                Else
                    citTree.changeStatus(meDocId, SipPatentMember.MemberStatus.None)
                End If
            End If
            If meFamily.ContainsKey(meDocId) Then
                RaiseEvent ButtonClick(ButtonClickType.NotRelOff, meFamily(meDocId))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pins the button's mouse state to MouseOver while it is checked and to MouseOut otherwise, so
    ''' its look matches its check state.
    ''' </summary>
    Private Sub SetButtonCheck(ByVal btn As LngSelect.LocalisedControls.SipToolStripButtonControl, ByVal isChecked As Boolean)
        If isChecked Then
            btn.SetChecked(True, False)
            btn.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseOver
        Else
            btn.SetChecked(False, False)
            btn.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseOut
        End If
    End Sub

    ''' <summary>
    ''' A wheel action can change the zoom of the text box. When it does, the new factor is stored
    ''' and the scrollbar is recomputed for the new text size.
    ''' </summary>
    Private Sub txtPatentInfo_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtPatentInfo.MouseWheel
        If _zoomFactor <> txtPatentInfo.ZoomFactor Then
            _zoomFactor = txtPatentInfo.ZoomFactor
            txtPatentInfo.UpdateScrollbarAfterResize()
        End If
    End Sub

#Region "Swich Documents"

    ''' <summary>
    ''' Only text that IsWebLink accepts is passed to Process.Start; any other link text returns
    ''' without doing anything. A start failure is reported and shown to the user.
    ''' </summary>
    Private Sub txtPatentInfo_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles txtPatentInfo.LinkClicked
        Try
            If Not IsWebLink(e.LinkText) Then Return
            Process.Start(e.LinkText)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function IsWebLink(ByVal linkText As String) As Boolean
        If String.IsNullOrEmpty(linkText) Then Return False
        Dim target As Uri = Nothing
        If Not Uri.TryCreate(linkText, UriKind.Absolute, target) Then
            If Not linkText.StartsWith("www.", StringComparison.OrdinalIgnoreCase) Then Return False
            If Not Uri.TryCreate("http://" & linkText, UriKind.Absolute, target) Then Return False
        End If
        Return target.Scheme = Uri.UriSchemeHttp OrElse target.Scheme = Uri.UriSchemeHttps OrElse
               target.Scheme = Uri.UriSchemeFtp OrElse target.Scheme = Uri.UriSchemeMailto
    End Function

    ''' <summary>
    ''' A left click opens the current document in the browser; any other button shows the document
    ''' number menu.
    ''' </summary>
    Private Sub txtDocNo_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtDocNo.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            StartBrowser(meDocId)
        Else
            ShowDocNoMenu()
        End If
    End Sub

    Private Sub picDownloadPDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picDownloadPdf.Click
        Glob.ViewHandler.DownloadPdf(True)
    End Sub

    ''' <summary>
    ''' The subject is the country code followed by the document number. In the body link, "?" and
    ''' "&amp;" are written as %3F and %26 so that they stay part of the Body value. If meDocId is
    ''' not in meFamily, the lookup throws, and the error is reported and shown.
    ''' </summary>
    Private Sub btnSendPerEMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendPerEMail.Click
        Try
            Process.Start("mailto:?Subject=interesting patent: " & meFamily(meDocId).CC & meFamily(meDocId).DocNo & "&Body=http://www.patentportal.example/13_Data/PatentViewer.aspx%3Ftyp=1%26ff=%26d=" &
                          meDocId.ToString())
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub picLegStat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picLegStat.Click
        ShowLegalStatus(meMemId)
    End Sub


    Private Sub btnHLMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHLMenu.Click
        ShowHighlightingMenu()
    End Sub

    Private Sub btnKeywordsMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnKeywordsMenu.Click
        ShowKeyWords()
    End Sub

    ''' <summary>
    ''' The dialog is opened with the form's parent as owner when one exists.
    ''' </summary>
    Public Sub ShowHighlightingMenu()
        If Me.Parent Is Nothing Then
            TextHighlighting.Schema.Default.ShowDialog(False)
        Else
            TextHighlighting.Schema.Default.ShowDialog(False, Me.Parent)
        End If
    End Sub

    ''' <summary>
    ''' Passes the title, abstract, claims and description to the keyword dialog before showing it.
    ''' </summary>
    Public Sub ShowKeyWords()
        KeyWords.Itf.SetText(meFullText.GetText(FullTextType.Title), meFullText.GetText(FullTextType.Abstract), meFullText.GetText(FullTextType.Claims), meFullText.GetText(FullTextType.Description))
        KeyWords.Itf.ShowDialog()
    End Sub

    ''' <summary>
    ''' Acts on the kind of link clicked. The current zoom is saved first, because several branches
    ''' reload the text. A legal-status icon opens the status page, a PDF icon downloads the file, a
    ''' document-link icon shows the document links, and a plain name link switches the view to that
    ''' family member.
    ''' </summary>
    Private Sub txtPatentInfo_SipLinkClicked(ByVal l As SipFlatTextBox.Link) Handles txtPatentInfo.SipLinkClicked
        _zoomFactor = txtPatentInfo.ZoomFactor
        If TypeOf l Is DocIdLink Then
            Dim docIdL As DocIdLink = CType(l, DocIdLink)
            If docIdL.IsLs Then
                ShowLegalStatus(meFamily(docIdL.DocId).MemId)
            ElseIf docIdL.IsPdf Then
                Dim fn As String
                Dim pm As SipPatentMember = meFamily(docIdL.DocId)
                Dim _tmpDir As New INavOptions.TempDirectory
                ' The PDF is saved in the temporary image directory under the country code, number
                ' and kind code, for example a name like "XX1234A1.pdf".
                fn = _tmpDir.ImageDirectory & "\" & pm.CC & pm.DocNo & pm.KD & ".pdf"
                Dim pCtrl = New ImageDownload(pm.CC, pm.DocNo, pm.KD)
                pCtrl.StartDownloadPDF(fn, True)
            ElseIf docIdL.IsDocLink Then
                ShowDocLinks(docIdL.DocId)
            Else
                ' Before switching the patent, the search buttons are disabled and the extra
                ' fields are cleared, so nothing from the previous document stays usable.
                SetSearchButtonEnabled(False, btnInvToSarch)
                SetSearchButtonEnabled(False, btnAppToSarch)
                SetSearchButtonEnabled(False, btnIPCToSarch)
                tabAddFld.Clear()
                meDocId = docIdL.DocId
                meMemId = meFamily(meDocId).MemId
                ' Each switch request is passed a new, incremented ViewHandlerID.
                Glob.ViewHandlerID += 1
                HostLoadingCircle.Visible = False
                Glob.ViewHandler.SwitchPatent(meDocId, meMemId, Glob.ViewHandlerID)
                If meFamily.ContainsKey(meDocId) Then RaiseEvent PatentChange(meFamily(meDocId))
            End If
            ' Clears the selection the click left behind.
            txtPatentInfo.SelectionStart = 0
            txtPatentInfo.SelectionLength = 0
        ElseIf TypeOf l Is MemStatLink Then
            SwitchMemStat(CType(l, MemStatLink))
        ElseIf TypeOf l Is SectionLink Then
            Dim sl As SectionLink = CType(l, SectionLink)
            ' Toggling a section saves the scroll position, flips the section's expanded state and
            ' renders the full text again.
            meScrollPos = txtPatentInfo.ScrollPosition
            meFullText.SwitchExpanded(sl.Type)
            UpdateFulltext(meFullText)
        ElseIf TypeOf l Is SortLink Then
            ' Every click on the same column reverses its sort direction. The column and direction
            ' are stored on the view handler before the table is rebuilt.
            meLastSortCol = CType(CType(l, SortLink).Sort, Column)
            Dim sortD As Windows.Forms.SortOrder = GetSortOrder(meLastSortCol)
            Glob.ViewHandler.LastSortCol = meLastSortCol
            Glob.ViewHandler.LastSortDirection = sortD
            Glob.ViewHandler.UpdateFamilyTable(meLastSortCol, sortD)
        End If
    End Sub

    ''' <summary>
    ''' Cycles the member status None to Read, Read to Read plus NotRel, and Read plus NotRel back
    ''' to None. The new status is copied to every entry with the same MemId, and the toolbar is
    ''' synced when that member is shown. The table is then redrawn, the status is uploaded
    ''' asynchronously and MemStatChanged is raised.
    ''' </summary>
    Private Sub SwitchMemStat(ByVal sl As MemStatLink)
        If meFamily.ContainsKey(sl.DocId) Then
            Dim pm As SipPatentMember = meFamily(sl.DocId)
            If (pm.Status And SipPatentMember.MemberStatus.NotRel) = SipPatentMember.MemberStatus.NotRel Then
                pm.Status = SipPatentMember.MemberStatus.None
            ElseIf (pm.Status And SipPatentMember.MemberStatus.Read) = SipPatentMember.MemberStatus.Read Then
                pm.Status = SipPatentMember.MemberStatus.Read Or SipPatentMember.MemberStatus.NotRel
            Else
                pm.Status = SipPatentMember.MemberStatus.Read
            End If
            For Each mem As SipPatentMember In meFamily.Values
                If mem.MemId = pm.MemId Then
                    mem.Status = pm.Status
                End If
            Next
            If pm.MemId = meMemId Then
                SetReadNotRel(meMemId, pm.IsRead, pm.IsNotRel)
            End If
            UpdateFamilyTable()
            Dim ms As New ServerMemStat(Glob.User.Id)
            ms.Add(pm.MemId, pm.Status)
            ms.UploadAsync()
            RaiseEvent MemStatChanged(pm.MemId, pm.Status)
        End If
    End Sub

    ''' <summary>
    ''' The first request for a column returns Ascending, and each later request for it flips the
    ''' direction stored in mSortOrder. For one column the sequence is Ascending, Descending,
    ''' Ascending.
    ''' </summary>
    Private Function GetSortOrder(ByVal sortId As Integer) As SortOrder
        If Not mSortOrder.ContainsKey(sortId) Then
            mSortOrder.Add(sortId, SortOrder.Ascending)
        ElseIf mSortOrder(sortId) = SortOrder.Ascending Then
            mSortOrder(sortId) = SortOrder.Descending
        Else
            mSortOrder(sortId) = SortOrder.Ascending
        End If
        Return mSortOrder(sortId)
    End Function

    ''' <summary>
    ''' Fills the {LG} and {memid} placeholders of the server option "G_Lnk_LegStatInfo" with the
    ''' interface language and the member id, then opens the result.
    ''' </summary>
    Private Sub ShowLegalStatus(ByVal memId As Long)
        Try
            Dim lnk As String = Glob.ServerOptions.ValStr("G_Lnk_LegStatInfo").Replace("{LG}", ExtendedInterface.Language).Replace("{memid}", memId)
            Process.Start(lnk)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub StartBrowser(ByVal docId As Long)
        Try
            Dim lnk As String = GetTaldeMexLink(docId)
            Process.Start(lnk)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the viewer address by appending the document id as the d parameter.
    ''' </summary>
    Private Function GetTaldeMexLink(ByVal docId As Long) As String
        Return "http://www.patentportal.example/13_Data/PatentViewer.aspx?typ=1&ff=&d=" & docId.ToString
    End Function

    ''' <summary>
    ''' Searches all nested child controls by name and takes the first match. It returns False and
    ''' leaves outCtrl unchanged when no control has that name.
    ''' </summary>
    Private Function GetControl(ByVal inControl As String, ByRef outCtrl As Control) As Boolean
        Dim fCtrl() As Control = Me.Controls.Find(inControl, True)
        If fCtrl.Length > 0 Then
            outCtrl = fCtrl(0)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Posts the delegate to the UI thread without waiting for it and returns the IAsyncResult.
    ''' Before the handle is created, and when posting fails, it returns Nothing and the call is
    ''' dropped.
    ''' </summary>
    Public Function DoInvoke(ByVal method As System.Delegate) As Object
        Try
            If Me.IsHandleCreated Then
                Return Me.BeginInvoke(method)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' _noSplitSave stops SaveSplitSettings from running while the distances are set here, because
    ''' setting them raises SplitterMoved. The stored values are pane sizes measured from the right
    ''' and bottom edges, used only when above 30. For example, Width 1000 and a stored 300 give a
    ''' SplitterDistance of 700.
    ''' </summary>
    Private Sub LoadSplitSettings()
        _noSplitSave = True
        Try
            Dim sW As Integer = INavOptions.SimpleInterface.Default.OptionInt("PatentViewSplitW")
            Dim sH As Integer = INavOptions.SimpleInterface.Default.OptionInt("PatentViewSplitH")
            If sW > 30 Then
                splitMain.SplitterDistance = Width - sW
            End If
            If sH > 30 Then
                splitRight.SplitterDistance = Height - sH
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)

        End Try
        _noSplitSave = False
    End Sub

    ''' <summary>
    ''' Stores the right and bottom pane sizes, not the splitter distances, so they stay the same
    ''' when the form size changes. Sizes of 30 or less are not saved, which keeps a collapsed pane
    ''' from being restored.
    ''' </summary>
    Private Sub SaveSplitSettings()
        If Not _noSplitSave Then
            If Width - splitMain.SplitterDistance > 30 Then
                INavOptions.SimpleInterface.Default.OptionInt("PatentViewSplitW") = Width - splitMain.SplitterDistance
            End If
            If Height - splitRight.SplitterDistance > 30 Then
                INavOptions.SimpleInterface.Default.OptionInt("PatentViewSplitH") = Height - splitRight.SplitterDistance
            End If
        End If
    End Sub

    Private Sub splitMain_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splitMain.SplitterMoved
        SaveSplitSettings()
    End Sub

    Private Sub splitRight_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splitRight.SplitterMoved
        SaveSplitSettings()
    End Sub

#End Region

End Class
