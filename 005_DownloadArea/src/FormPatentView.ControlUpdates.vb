' Partial form code that applies data-driven updates to the patent view's controls from any
' thread. Small value objects such as DocNoValue, TextChangeValue and ListAddValue arrive in the
' Set/Add/Clear/Get entry points, which marshal to the UI thread through DoInvoke or Invoke, and
' the INVOKE_/THREAD_ methods then change the controls. Some form state is shared across these
' steps: meScrollPos is saved before a re-render and restored in INVOKE_SetRTF, m_DocNo must be
' set before the document number label reads it, and meFullText and meFamily decide which
' sections, links and markers are drawn. Errors are caught and shown in message boxes, not passed
' back to the caller.
Imports DocumentLinkBrowser
Imports INavOptions
Imports InfoPAgeMenu
Imports SearchArea
Imports VelneZa
Imports WordExport

Imports System.Threading

Imports Common
Imports Common.Controls
Imports Common.Imaging
Imports Common.Printing
Imports Common.ToolStrips
Imports Common.Scintilla
Imports System.Linq

Partial Public Class FormPatentView
    Inherits RentaRia.InavBaseForm

#Region " Status Button for Taskitems"

    ''' <summary>
    ''' Marks the task item's status on the TaskItemStatButton controls in pnlTaskItemCtrls; the
    ''' behaviour depends on the login start mode, and other start modes change nothing but
    ''' m_TaskItem.
    ''' </summary>
    Private Sub SetActualTaskItemStatus(ByVal ts As Tasks.Items.Model)
        m_TaskItem = ts
        ' In process mode the comment info button is hidden and the button whose status ID matches
        ' is checked; other buttons are left as they were, and a null task item checks none.
        If (User.Login.StartMode = User.InavStartType.Process) Then
            If Me.InvokeRequired Then
                Me.Invoke(New MethodInvoker(Sub() btnTaskCmtInfo.Visible = False))
            Else
                btnTaskCmtInfo.Visible = False
            End If
            For Each c As Control In pnlTaskItemCtrls.Controls
                If (TypeOf (c) Is TaskItemStatButton) Then
                    Dim b As TaskItemStatButton = c
                    If ((Not m_TaskItem Is Nothing) AndAlso m_TaskItem.Stat.ID = b.TaskItemStat.ID) Then
                        b.SetChecked(True, False)
                    End If
                End If
            Next

        ElseIf (User.Login.StartMode = User.InavStartType.TaskProject) Then

            ' In task project mode every status button is first enabled and shown; unlike the
            ' other UI writes, these two calls always go through Invoke.
            Me.Invoke(New MethodInvoker(Sub() SetAllTaskItemStatBtnEnabled(True)))
            Me.Invoke(New MethodInvoker(Sub() SetAllTaskItemStatBtnVisible(True)))

            If (Not m_TaskItem Is Nothing) Then
                If Me.InvokeRequired Then
                    Me.Invoke(New MethodInvoker(Sub() btnTaskCmtInfo.ToolTipText = m_TaskItem.StatCmt))
                Else
                    btnTaskCmtInfo.ToolTipText = m_TaskItem.StatCmt
                End If

                ' The comment button is shown and the fading timer started only when the item has
                ' at least one comment; otherwise the button is hidden.
                If (m_TaskItem.Comments.Any()) Then
                    If Me.InvokeRequired Then
                        Me.Invoke(New MethodInvoker(Sub() btnTaskCmtInfo.Visible = True))
                    Else
                        btnTaskCmtInfo.Visible = True
                    End If
                    If Me.InvokeRequired Then
                        Me.Invoke(New MethodInvoker(Sub() _fadingTimer.Start()))
                    Else
                        Me._fadingTimer.Start()
                    End If
                Else
                    If Me.InvokeRequired Then
                        Me.Invoke(New MethodInvoker(Sub() btnTaskCmtInfo.Visible = False))
                    Else
                        btnTaskCmtInfo.Visible = False
                    End If
                End If
            End If

            If (Not m_TaskItem Is Nothing) Then
                ' For research tasks and for all other types alike, only the button whose status
                ' ID equals the item's status ID is checked, and every other button is unchecked.
                If (m_TaskItem.Stat.Type = Tasks.TaskStatType.ResearchTask) Then
                    ' SET / Activate the Buttons for the comment combination task
                    For Each c As Control In pnlTaskItemCtrls.Controls
                        If (TypeOf (c) Is TaskItemStatButton) Then
                            Dim b As TaskItemStatButton = c
                            If (m_TaskItem.Stat.ID = b.TaskItemStat.ID) Then
                                b.SetChecked(True, False)
                            Else
                                Me.Invoke(New MethodInvoker(Sub() b.SetChecked(False, False)))
                            End If
                        End If
                    Next

                Else
                    For Each c As Control In pnlTaskItemCtrls.Controls
                        If (TypeOf (c) Is TaskItemStatButton) Then
                            Dim b As TaskItemStatButton = c
                            If (m_TaskItem.Stat.ID = b.TaskItemStat.ID) Then
                                b.SetChecked(True, False)
                            Else
                                Me.Invoke(New MethodInvoker(Sub() b.SetChecked(False, False)))
                            End If
                        End If
                    Next
                End If
            Else
                ' With no task item, every status button is unchecked.
                For Each c As Control In pnlTaskItemCtrls.Controls
                    If (TypeOf (c) Is TaskItemStatButton) Then
                        Dim b As TaskItemStatButton = c
                        Me.Invoke(New MethodInvoker(Sub() b.SetChecked(False, False)))
                    End If
                Next
            End If
        End If
    End Sub


#End Region


#Region " Change texts in controls wire-safe "

    Private Sub SetFullText(ByVal f As FullTextChangeValue)
        Me.UpdateFulltext(f.FullText)
    End Sub

    ''' <summary>
    ''' Saves the current scroll position first, because INVOKE_SetRTF restores meScrollPos after
    ''' the full text is rendered again.
    ''' </summary>
    Public Sub ReShowFullText()
        meScrollPos = txtPatentInfo.ScrollPosition
        UpdateFulltext(meFullText)
    End Sub

    Private Sub UpdateFulltext(ByVal inFt As FullTextInfo)
        ' The lock on the handler lets only one update run at a time; any failure is shown as a
        ' critical message and is not rethrown.
        SyncLock meFullTextHandler
            Try
                meFullTextHandler.Update(inFt)
            Catch ex As Exception
                MsgBox("Error in function UpdateFulltext: " & ex.Message, MsgBoxStyle.Critical)
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' True asks the view handler to reload the family from the server; false only redraws the
    ''' table from the family data already held.
    ''' </summary>
    Public Sub UpdateFamilyTable(ByVal loadFromServer As Boolean)
        If loadFromServer Then
            meScrollPos = txtPatentInfo.ScrollPosition
            Glob1.ViewHandler.LoadFamilyFromServer()
        Else
            UpdateFamilyTable()
        End If
    End Sub

    Private Sub UpdateFamilyTable()
        meScrollPos = txtPatentInfo.ScrollPosition
        If (Not Glob1.ViewHandler Is Nothing) Then
            ' Redraws with the last sort column, and passes its stored sort order when mSortOrder
            ' has one for that column; otherwise the handler's default order is used.
            If (mSortOrder.ContainsKey(meLastSortCol)) Then
                Glob1.ViewHandler.UpdateFamilyTable(meLastSortCol, mSortOrder(meLastSortCol))
            Else
                Glob1.ViewHandler.UpdateFamilyTable(meLastSortCol)
            End If
        End If
    End Sub

    Public Sub UpdateComment(ByVal newCmt As String)
        meScrollPos = txtPatentInfo.ScrollPosition
        meFullText.SetText(newCmt, FullTextType.Comment)
        ' The new comment is always stored, but the text is re-rendered only when the comment
        ' section is expanded; a collapsed section shows no change.
        If (meFullText.GetExpanded(FullTextType.Comment)) Then
            UpdateFulltext(meFullText)
        End If
    End Sub

    Private Sub SetDocNoIco(ByVal d As DocNoIcoValue)
        Me.SetDocNoIco(d.Icon, d.Text)
    End Sub

    Private Sub SetDocNoIco(ByVal ico As Image, ByVal txtCmt As String)
        DoInvoke(Sub() Me.INVOKE_SetDocNoIco(ico, txtCmt))
    End Sub

    ''' <summary>
    ''' Fits the document number icon into the picture box, whose height sets the limit. Example:
    ''' height 20 gives newMaxSize 18; a 24x16 icon exceeds it, so the box width becomes 20 and an
    ''' 18x18 thumbnail is shown, while a 16x16 icon is shown unchanged in a box 19 wide.
    ''' </summary>
    Private Sub INVOKE_SetDocNoIco(ByVal ico As Image, ByVal txtCmt As String)
        Try
            If (Not ico Is Nothing) Then
                Try
                    Dim maxPicSve As Integer = picDocNoIco.Height
                    ' Multiplying by 0.9 gives a Double, and assigning it to an Integer rounds it
                    ' to the nearest whole number.
                    Dim newMaxSize As Integer = maxPicSve * 0.9
                    If (ico.Width > newMaxSize OrElse ico.Height > newMaxSize) Then
                        picDocNoIco.Width = maxPicSve
                        picDocNoIco.Image = Common.Imaging.Graphics.CreateThumbnail(ico, newMaxSize, newMaxSize)
                    Else
                        picDocNoIco.Width = ico.Width + 3
                        picDocNoIco.Image = ico
                    End If
                Catch ex As Exception
                    ' If the thumbnail cannot be made, the icon is shown at its own size.
                    picDocNoIco.Width = ico.Width + 3
                    picDocNoIco.Image = ico
                End Try

                Me._Tooltip1.SetToolTip(picDocNoIco, txtCmt)

                ' The label takes the rest of the panel width, so it shrinks as the icon grows.
                LabelDocNo.Width = pnlDocNo.Width - (picDocNoIco.Width)

            Else
                ' With no icon the box collapses to zero width; the label width and the tooltip
                ' are left unchanged.
                picDocNoIco.Width = 0
                picDocNoIco.Image = Nothing
            End If
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Error", Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Error)
        End Try
    End Sub

    Private Sub SetDocNo(ByVal d As DocNoValue)
        ' m_DocNo must be stored before SetDocNoText runs, because INVOKE_SetDocNoText reads the
        ' field, not its parameter.
        m_DocNo = d
        SetDocNoText(d)
        SetLsButton(d)
    End Sub

    Private Sub SetLsButton(ByVal d As DocNoValue)
        ' Invoke on picLegStat runs the update on that control's UI thread and waits until it has
        ' finished.
        picLegStat.Invoke(New MethodInvoker(Sub() Me.INVOKE_SetLSButton(d)))
    End Sub

    Private Sub INVOKE_SetLSButton(ByVal d As DocNoValue)
        Try
            ' The menu item is looked up by the name "itmLS"; if no such item exists, the failed
            ' access is caught and shown as an error message.
            ToolsToolStripMenuItem.DropDownItems("itmLS").Image = Glob1.GetLSImage(d.Ls)
            picLegStat.Image = Glob1.GetLSImage(d.Ls)
            _Tooltip1.SetToolTip(picLegStat, SipPatentMember.GetLsName(d.Ls))
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Error", Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Error)
        End Try
    End Sub

    Private Sub SetDocNoText(ByVal d As DocNoValue)
        LabelDocNo.Invoke(New MethodInvoker(Sub() Me.INVOKE_SetDocNoText(d)))
    End Sub


    Private Sub INVOKE_SetDocNoText(ByVal d As DocNoValue)
        Try
            LabelDocNo.Text = m_DocNo.FullDocNo
            ' The label text is set first, so the shortening in SetTruncText works on the new
            ' document number.
            LabelDocNo.SetTruncText()
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Error", Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Error)
        End Try
    End Sub

#End Region

#Region " Add item to list-combo-control "

    Private Sub AddListItems(ByVal l As ListAddValue)
        DoInvoke(Sub() Me.THREAD_AddListItems(l))
    End Sub

    ''' <summary>
    ''' Fills a button's context menu or a combo box from l.List, and notes whether any entry has a
    ''' positive key.
    ''' </summary>
    Private Sub THREAD_AddListItems(ByVal l As ListAddValue)
        Try

            Dim p As Control = Nothing
            Dim DocNoAvailable As Boolean = False
            ' Nothing happens when no control matches l.Control.
            If (Me.GetControl(l.Control, p)) Then
                If (TypeOf p Is Button) Then

                    Dim btn As Button = p
                    btn.Enabled = True
                    ' The button menu is rebuilt from scratch; each item is named after its key so
                    ' a selection can be traced back to the key.
                    btn.ContextMenuStrip.Items.Clear()

                    For Each kp As KeyValuePair(Of Long, String) In l.List
                        btn.ContextMenuStrip.Items.Add(kp.Value).Name = kp.Key.ToString
                        If (kp.Key > 0) Then
                            DocNoAvailable = True
                        End If
                    Next

                    ' The button shows the first entry's text, so an empty list raises an error
                    ' here, which the outer handler shows in a message box.
                    btn.Text = btn.ContextMenuStrip.Items(0).Text
                    btn.AutoSize = True

                Else
                    Dim cbo As ComboBox = p
                    cbo.Enabled = True

                    ' Items are added as KeyValuePair(Of Long, String), so the box displays Value
                    ' and returns Key as the selected value.
                    cbo.DisplayMember = "Value"
                    cbo.ValueMember = "Key"

                    For Each kp As KeyValuePair(Of Long, String) In l.List
                        ' The combo box is not cleared first; an entry whose text is already shown
                        ' is skipped, even if its key differs.
                        If (cbo.FindStringExact(kp.Value) = -1) Then 'No double values
                            Dim i As Integer = cbo.Items.Add(kp)
                            If (kp.Key > 0) Then
                                DocNoAvailable = True
                            End If
                            ' The entry whose key equals l.Selected becomes the selection; if none
                            ' matches, the selection stays as it was.
                            If (kp.Key = l.Selected) Then
                                cbo.SelectedIndex = i
                            End If
                        End If
                    Next

                    ' The search buttons for applicants, inventors and IPC are enabled only for
                    ' licenses above PowerUser and only when some entry has a positive key.
                    If (User.Login.ActiveUser.License.IsHigher(User.License.LicenseType.PowerUser)) Then
                        If (DocNoAvailable) Then
                            If (cbo Is lstApplicant) Then Me.SetSearchButtonEnabled(True, btnAppToSearch)
                            If (cbo Is lstInventor) Then Me.SetSearchButtonEnabled(True, btnInvToSearch)
                            If (cbo Is lstIpc) Then Me.SetSearchButtonEnabled(True, btnIPCToSearch)
                        End If
                    End If

                    AdaptWidthToText(cbo)

                End If
            End If

        Catch ex As Exception
            MsgBox("Error in THREAD_AddListItems: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Only the drop-down width grows, never shrinks, and the box itself keeps its width. Items
    ''' that are not a KeyValuePair(Of Long, String) are skipped. Text is measured with the form's font.
    ''' </summary>
    Public Sub AdaptWidthToText(ByVal cbo As ComboBox)
        Using g As System.Drawing.Graphics = CreateGraphics()

            ' MaxWidth starts at zero, so a box with no matching items keeps its drop-down width.
            Dim MaxWidth As Integer

            For Each o As Object In cbo.Items
                If (TypeOf o Is KeyValuePair(Of Long, String)) Then
                    Dim Kvp As KeyValuePair(Of Long, String) = CType(o, KeyValuePair(Of Long, String))
                    Dim tmpWidth = TextRenderer.MeasureText(Kvp.Value, Me.Font).Width
                    If (tmpWidth > MaxWidth) Then MaxWidth = tmpWidth
                End If
            Next
            If (cbo.DropDownWidth < MaxWidth) Then cbo.DropDownWidth = MaxWidth

        End Using
    End Sub

#End Region

#Region " Set text in control text wire-safe "

    Private Sub SetControlText(ByVal t As TextChangeValue)
        DoInvoke(Sub() Me.INVOKE_SetControlText(t))
    End Sub

    Private Sub INVOKE_SetControlText(ByVal t As TextChangeValue)
        Try
            ' Tool strip targets are looked up in the form's tool strips and must be
            ' ToolStripTextBox items; the cast fails for any other item type.
            If (t._bIsToolStripControl) Then
                Dim tsi As ToolStripItem = Nothing
                LookupToolStripControl(t.Control, Me, tsi)
                Dim mni As ToolStripTextBox = tsi
                mni.Text = t.Text
            Else
                Dim ctrl As Control = Nothing
                If (Me.GetControl(t.Control, ctrl)) Then
                    If (TypeOf ctrl Is Controls.SipFlatTextBox) Then
                        Dim sftb As SipFlatTextBox = ctrl
                        sftb.Text = t.Text
                        ' The whole text is selected so the color applies to all of it, and the
                        ' selection is then collapsed to the start so no highlight is left.
                        sftb.SelectionStart = 0
                        sftb.SelectionLength = sftb.TextLength
                        sftb.SelectionColor = t.Color
                        sftb.SelectionStart = 0
                        sftb.SelectionLength = 0
                    ElseIf (TypeOf ctrl Is RichTextBox) Then
                        Dim rtb As RichTextBox = ctrl
                        rtb.Text = t.Text
                        rtb.SelectionStart = 0
                        rtb.SelectionLength = rtb.TextLength
                        rtb.SelectionColor = t.Color
                        rtb.SelectionStart = 0
                        rtb.SelectionLength = 0
                    Else
                        ' Any other control only has its Text set, without color.
                        ctrl.Text = t.Text
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("Error in invoke function SetControlText: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub SetRTF(ByVal t As TextChangeValue)
        ' The caller returns at once and does not wait for the RTF to be rendered. The update is
        ' queued on the UI thread from the caller's thread, so updates keep the order they arrive in.
        Me.THREAD_SetRTF(t)
    End Sub

    Private Sub THREAD_SetRTF(ByVal t As TextChangeValue)
        Try
            ' Catches failures while handing the call to the UI thread; errors inside the render
            ' are handled by INVOKE_SetRTF.
            DoInvoke(Sub() Me.INVOKE_SetRTF(t))
        Catch ex As Exception
            MsgBox("Error in THREAD_SetRTF: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub INVOKE_SetRTF(ByVal t As TextChangeValue)
        Try
            Dim ctrl As Control = Nothing
            If (Me.GetControl(t.Control, ctrl)) Then
                If (TypeOf ctrl Is SipFlatTextBox) Then
                    Dim sftb As SipFlatTextBox = ctrl
                    ' Old text, links and markers are removed before the new RTF is loaded, so
                    ' nothing is left from the previous document.
                    sftb.Clear()
                    sftb.Links.Clear()
                    sftb.AdditionalMarker.Clear()
                    sftb.Rtf = t.Text
                    ' When the family section is expanded, each family member not already linked
                    ' gets a link to its document; these are added to the caller's own t.Links.
                    If (meFullText.GetExpanded(FullTextType.Family)) Then
                        For Each mem As SipPatentMember In meFamily.Values
                            If (Not t.Links.ContainsKey(mem.DocId)) Then
                                t.Links.Add(New DocIdLink(mem.DocId, mem.FullName, False, False, False))
                            End If
                        Next
                    End If
                    If (t.Links.Count > 0) Then
                        For Each l As Link In t.Links.Values
                            sftb.Links.Add(l)
                        Next
                        ' Link positions must be set before AddLsPdfLinks, which places its extra
                        ' links relative to each link's Start and End.
                        sftb.SetLinkPositions()
                        Me.AddLsPdfLinks(sftb)
                    End If
                    ' Markers are added even when there are no links.
                    Me.AddAdditionalMarker(sftb)

                    ' Restores the scroll position saved by the caller before the re-render.
                    sftb.SetScrollOptions(meScrollPos, False)
                    sftb.UpdateScrollBarMarker()
                    sftb.SetTrackBarVisible()
                    If (sftb.Name.ToLower = "txtpatentinfo") Then
                        ' For the main patent text the zoom is set to 1 first, so the stored
                        ' _zoomFactor is then applied as a change before the scrollbar is
                        ' refitted.
                        sftb.ZoomFactor = 1
                        sftb.ZoomFactor = _zoomFactor
                        sftb.UpdateScrollbarAfterResize()
                    End If
                ElseIf (TypeOf ctrl Is RichTextBox) Then
                    Dim rtb As RichTextBox = ctrl
                    rtb.Rtf = t.Text
                End If
            End If
        Catch ex As Exception
            MsgBox("Error in invoke function SetRTF: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' For each document link in the family table, adds a one-character status link before it and
    ''' up to three one-character links after it, one per visible column. Example: a link spanning
    ''' 100 to 110 in a table with icons gets a status link at 96 to 97; with LS, PDF and Lnk all
    ''' visible the others follow at 111, 117 and 123, each 6 apart.
    ''' </summary>
    Private Sub AddLsPdfLinks(ByVal fb As SipFlatTextBox)
        Dim appendLinks As New List(Of Link)
        ' Column visibility comes from the server option list "PatViewColVisibleList", read once
        ' for all links.
        Dim s As New ServerOptionList(Glob1.ServerOptions, "PatViewColVisibleList")
        Dim sArray() As ServerOptionList.SvrOpt = s.GetOptionList
        For Each l As Link In fb.Links.Values
            If (TypeOf l Is DocIdLink) Then
                Dim dl As DocIdLink = l
                Dim msl As New MemStatLink(dl.DocId)
                Dim pdfL As New DocIdLink(dl.DocId, "", True, False, False)
                Dim epL As New DocIdLink(dl.DocId, "", False, True, False)
                Dim wdL As New DocIdLink(dl.DocId, "", False, False, True)
                Dim mvStart As Integer = l.End + 1
                If (meFamily.ContainsKey(dl.DocId)) Then
                    ' The legal status name is used as a tooltip only for documents present in
                    ' meFamily.
                    pdfL.ToolTip = SipPatentMember.GetLsName(meFamily(dl.DocId).LegalStatus)
                End If
                ' The status link sits two characters before the document link, or four when the
                ' family table draws icons.
                If (FamilyRTFTable.FamilyHasIcon(meFamily)) Then
                    msl.Start = l.Start - 4
                Else
                    msl.Start = l.Start - 2
                End If
                msl.End = msl.Start + 1
                appendLinks.Add(msl)
                ' The columns are checked in the order LS, PDF, Lnk, and each visible one takes
                ' the next slot, so when LS is hidden the PDF link starts right after the document
                ' link.
                If (FamilyRTFTable.ColumnVisible(sArray, Column.LS)) Then
                    pdfL.Start = mvStart
                    pdfL.End = pdfL.Start + 1
                    mvStart = mvStart + 6
                    appendLinks.Add(pdfL)
                End If
                If (FamilyRTFTable.ColumnVisible(sArray, Column.PDF)) Then
                    epL.Start = mvStart
                    epL.End = epL.Start + 1
                    mvStart = mvStart + 6
                    appendLinks.Add(epL)
                End If
                If (FamilyRTFTable.ColumnVisible(sArray, Column.Lnk)) Then
                    wdL.Start = mvStart
                    wdL.End = wdL.Start + 1
                    mvStart = mvStart + 6
                    appendLinks.Add(wdL)
                End If
            End If
        Next
        ' New links are collected first and added only after the loop, because adding them inside
        ' it would change fb.Links while its Values are being iterated.
        For Each al As Link In appendLinks
            fb.Links.Add(al)
        Next
    End Sub

    Private Sub AddAdditionalMarker(ByVal fb As SipFlatTextBox)
        Try
            ' The current document's full name gets a blue marker, but only if it is part of the
            ' loaded family.
            If (meFamily.ContainsKey(meDocId)) Then
                Dim addMarker As New SipFlatTextBox.AddMarker(meFamily(meDocId).FullName, Color.Blue)
                fb.AdditionalMarker.Add(addMarker)
            End If
            Dim secCount As Integer = meFullText.Count
            ' Sections are numbered from 1 to Count, and missing numbers are skipped. A shown
            ' caption gets "[-]" when its section is expanded and "[+]" when collapsed, for
            ' example "Abstract[-]".
            For i As Integer = 1 To secCount
                If (meFullText.Contains(i)) Then
                    If (meFullText.GetSection(i).ShowCaption) Then
                        Dim secMarker As String
                        If (meFullText.GetSection(i).Expanded) Then
                            secMarker = meFullText.GetSection(i).Caption & "[-]"
                        Else
                            secMarker = meFullText.GetSection(i).Caption & "[+]"
                        End If
                        Dim addMarker As New SipFlatTextBox.AddMarker(secMarker, Color.Black)
                        fb.AdditionalMarker.Add(addMarker)
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox("Error in function AddAdditionalMarker: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

#End Region

#Region " Clear Control wire-safe "

    ''' <summary>
    ''' Runs on the caller's thread and sends each change to the UI thread as its own Invoke call,
    ''' so the steps for one control run in order.
    ''' </summary>
    Private Sub ClearControl(ByVal t As TextChangeValue)

        Try
            If (t._bIsToolStripControl) Then
                Dim tsi As ToolStripItem = Nothing
                LookupToolStripControl(t.Control, Me, tsi)
                Dim mni As ToolStripTextBox = tsi
                Me.Invoke(New clrList(Sub() mni.Clear()))
            Else
                Dim p As Control = Nothing
                If (Me.GetControl(t.Control, p)) Then
                    If (TypeOf p Is SipDropDownButton) Then
                        Dim btn As SipDropDownButton = p
                        Me.Invoke(New clrList(Sub() btn.ContextMenuStrip.Items.Clear()))
                        ' A dropdown button keeps a single empty menu item and collapses to zero
                        ' width.
                        Me.Invoke(New clrList(Sub() btn.ContextMenuStrip.Items.Add("")))
                        Me.Invoke(New clrList(Sub() btn.Width = 0))
                    ElseIf (TypeOf p Is ComboBox) Then
                        Dim cbo As ComboBox = p
                        Me.Invoke(New clrList(Sub() cbo.Items.Clear()))
                        ' A combo box is left with one blank item and no selection.
                        Me.Invoke(New clrList(Sub() cbo.Items.Add("")))
                        Me.Invoke(New clrList(Sub() cbo.SelectedIndex = -1))
                    ElseIf (p Is picDocNoIco) Then
                        Me.Invoke(New clrList(Sub() picDocNoIco.Image = Nothing))
                        ' Clearing the document icon also shrinks pnlDocNo to a width of 2.
                        Me.Invoke(New clrList(Sub() pnlDocNo.Width = 2))
                    ElseIf (TypeOf p Is SipFlatTextBox) Then
                        Dim sftb As SipFlatTextBox = p
                        If (sftb.Name.ToLower = "txtpatentinfo") Then
                            ' For the main patent text the zoom is reset before the text, extra
                            ' info and markers are cleared.
                            Me.Invoke(New clrList(Sub() sftb.SetZoomToZero()))
                        End If
                        Me.Invoke(New clrList(Sub() sftb.Clear()))
                        Me.Invoke(New clrList(Sub() sftb.ClearAddInfos()))
                        Me.Invoke(New clrList(Sub() sftb.ClearMarker()))
                    ElseIf (TypeOf p Is MosaicView) Then
                        Me.ClearMosaic()
                    ElseIf (TypeOf p Is MultipageImage) Then
                        Me.ClearMultipageImage()
                    ElseIf (TypeOf p Is SipProgressBar) Then
                        ' For any progress bar, the image progress bar prgImg is the one that is
                        ' reset.
                        Me.Invoke(New clrList(Sub() ImageControlHandler.ClearImageProgress(prgImg)))
                    Else
                        ' Any other control type just has its Text emptied.
                        Me.Invoke(New clrList(Sub() p.Text = ""))
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("Error in function ClearControl: " & ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

#End Region

#Region " Get text of control wire-safe "

    ''' <summary>
    ''' The result is written back into t.Text, so the caller reads it from t once the invoked call
    ''' has run; if no control matches, t.Text is left unchanged.
    ''' </summary>
    Private Sub GetControlText(ByVal t As TextChangeValue)
        DoInvoke(Sub() Me.INVOKE_GetControlText(t))
    End Sub

    Private Sub INVOKE_GetControlText(ByVal t As TextChangeValue)
        Dim c As Control = Nothing
        If (Me.GetControl(t.Control, c)) Then
            t.Text = c.Text
        End If
    End Sub

#End Region

#Region " Clear Mosaic "

    Private Sub ClearMosaic()
        Try
            ' breakup stays True while the images are cleared and is set back to False in Finally,
            ' even when clearing fails.
            breakup = True
            ' The lock on ImageLockObj keeps the clearing from overlapping other code that holds
            ' the same lock; any error is rethrown to the caller.
            SyncLock ImageLockObj
                Me.Invoke(New clrList(Sub() picMosaic.Images.Clear()))
            End SyncLock
        Catch ex As Exception
            Throw ex
        Finally
            breakup = False
        End Try
    End Sub

#End Region

#Region " Change active image in image view "

    Private Sub SetActImage(ByVal i As ImageChangeValue)
        SetActImage(i.Page)
    End Sub

    ''' <summary>
    ''' The page number is handed to INVOKE_SetActImage through DoInvoke, so the change is made on
    ''' the UI thread.
    ''' </summary>
    Private Sub SetActImage(ByVal page As Integer)
        DoInvoke(Sub() Me.INVOKE_SetActImage(page))
    End Sub


#End Region

End Class
