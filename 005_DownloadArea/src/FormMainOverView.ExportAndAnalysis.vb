' Wires the main overview form's menu and toolbar clicks to exports, "search more" paging,
' read-status marking and analysis windows. The Excel and graphical-analysis windows are kept as
' single instances in Glob1 fields: a handler creates the form when the field is empty, restores
' it from minimized, then shows it or brings it to front. PDF export takes the selected member ids
' and expands them to family document ids. It checks both counts against a limit, then hands the
' matching family members to PdfExportStarter. The search-more path stores the chosen amount index
' in _actSearchMoreButtonIndex, which the limit check, the caption update and the menu enabling
' all read, and menu items are found by their "+N" text. Status marking writes through
' Glob1.SetMemStat and then calls RefreshStatus, which sends the refresh to whichever view is
' active.
Imports InavBasics.Searching
Imports INavOptions
Imports SIP.Core
Imports SIP.Core.Configuration
Imports WordExport
Imports DownloadArea.Forms
Imports ExcelExport
Imports RentaRia
Imports VelneZa
Imports ChartCreator
Imports ApplicantClass
Imports SearchArea

Partial Public Class FormMainOverView
    Inherits RentaRia.InavBaseForm

    ''' <summary>
    ''' Any exception from StartWordExport is shown as a critical message box, so it does not escape
    ''' the click event.
    ''' </summary>
    Private Sub WordExportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WordExportToolStripMenuItem.Click
        Try
            StartWordExport()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub ExcelExportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExcelExportToolStripMenuItem.Click
        Try
            StartExportExport()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the Excel export window again when the field is empty or the previous window was
    ''' disposed, because a disposed form cannot be shown again. No document or member ids are
    ''' passed here.
    ''' </summary>
    Public Sub StartExportExport()
        If Glob1.FrmExcelExport Is Nothing OrElse Glob1.FrmExcelExport.IsDisposed Then
            Glob1.FrmExcelExport = New FormExcelExport()
        Else
            ' Restores a minimized window first, so that BringToFront actually makes it visible.
            Glob1.FrmExcelExport.WindowState = FormWindowState.Normal
        End If
        If Not Glob1.FrmExcelExport.Visible Then
            Glob1.FrmExcelExport.Show()
        Else
            Glob1.FrmExcelExport.BringToFront()
        End If
        Return
    End Sub


    ''' <summary>
    ''' Validates the selection before the window opens. An empty member selection shows the
    ''' nothing-to-download message, and a document count above the user's ExcelExportLimit is
    ''' refused. For example, with a limit of 1000, 1001 selected documents stop here. Emptiness is
    ''' tested on member ids, while the limit is tested on document ids.
    ''' </summary>
    Public Sub StartExportExport_Old()
        Dim lstDocId() As Integer
        Dim lstMemberId() As Integer
        Dim maxExportAmount As Integer
        Dim old_result As String

        maxExportAmount = InavUserIni.Instance.ExcelExportLimit

        Try
            lstDocId = GetSelDocIdsInt() 'should we use visible or selected (antiWIW)

            lstMemberId = GetSelMemIds()

            If lstMemberId.Length = 0 Then
                MsgBox(LngSelect.My.Resources.strings.nothingToDownload, MsgBoxStyle.Information, Application.ProductName)
                Exit Sub
            End If

            If lstDocId.Length > maxExportAmount Then
                old_result = "The maximum number of documents for Excel-Export is " + maxExportAmount.ToString()
                MsgBox(old_result, MsgBoxStyle.Exclamation, Application.ProductName)
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        Try
            ' Only Nothing is tested here, so a closed and disposed window raises
            ' ObjectDisposedException on use, which the handler below reports.
            If Glob1.FrmExcelExport Is Nothing Then
                Glob1.FrmExcelExport = New FormExcelExport()
            Else
                Glob1.FrmExcelExport.WindowState = FormWindowState.Normal
            End If
            ' Ids are pushed only while the window is not running an export, so an export in
            ' progress keeps the ids it started with.
            If Not Glob1.FrmExcelExport.IsRunning Then
                Glob1.FrmExcelExport.SetDocAndMemIds(lstDocId, lstMemberId)
            End If

            If Not Glob1.FrmExcelExport.Visible Then
                Glob1.FrmExcelExport.Show()
            Else
                Glob1.FrmExcelExport.BringToFront()
            End If
        Catch ex2 As ObjectDisposedException 'ignore the repetitive message, if date export should be started again, but previous form was not yet collected by the GC.
            MsgBox(ex2.Message)
        End Try
    End Sub

    ''' <summary>
    ''' PDF export runs in three steps: take the selected members, expand them to family document
    ''' ids, then keep the family members whose document id is in that list. The count limit is
    ''' checked before and after the expansion.
    ''' </summary>
    Private Sub PDFExportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PDFExportToolStripMenuItem.Click
        Try
            Dim exportStarter As New PdfExportStarter()

            Dim visibleDocIds As Integer() = Nothing
            Dim lstFamilyDocId() As Integer = Nothing 'Docids that result from the family expansiion
            Dim fam As New SipPatentFamily()
            Dim docId2MemId As New Dictionary(Of Long, Long)
            Dim fullFamily() As SipPatentMember = Nothing
            Dim exportFamily() As SipPatentMember = Nothing
            Dim iCntExport As Integer = 0

            Dim lstMemberId() As Integer

            '1) Get all visible (=selectable?) members / docids 
            lstMemberId = GetSelMemIds()

            Dim maxPDFDownloadsAtOnce As Integer = ExportPath.MaxPDFExportsAtOnce
            Dim cntLimitError As String = String.Format("You can not export more than {0} patents at once!", maxPDFDownloadsAtOnce)

            ' The selected count is checked first, so an oversized selection is refused before the
            ' family lookup runs. For example, with a limit of 50, selecting 60 members stops
            ' here.
            If lstMemberId.Count() > maxPDFDownloadsAtOnce Then
                MsgBox(cntLimitError, MsgBoxStyle.Exclamation, Application.ProductName)
                Exit Sub
            End If

            If lstMemberId.Count() < 1 Then
                MsgBox(LngSelect.My.Resources.strings.nothingToDownload, MsgBoxStyle.Information, Application.ProductName)
                Exit Sub
            End If

            '2) get all fammembers
            Dim fv As FamilyView.FamilyView_Itf = New FamilyView.FamilyView_Itf(lstMemberId, GetSelDocIdsInt())
            ' Family expansion can yield more document ids than there are selected members, so the
            ' limit and emptiness checks are repeated on the expanded list.
            lstFamilyDocId = fv.GetDocids()

            ' A Nothing result from the family view ends the export without any message.
            If lstFamilyDocId Is Nothing Then Exit Sub

            If lstFamilyDocId.Count() > maxPDFDownloadsAtOnce Then
                MsgBox(cntLimitError, MsgBoxStyle.Exclamation, Application.ProductName)
                Exit Sub
            End If

            If lstFamilyDocId.Count() < 1 Then
                MsgBox(LngSelect.My.Resources.strings.nothingToDownload, MsgBoxStyle.Information, Application.ProductName)
                Exit Sub
            End If

            '3) restrict fammembers to visible members / docids 
            fullFamily = fam.GetPatentFamily(User.Login.ActiveUser, lstMemberId)
            ' If no family is returned, nothing is exported and no message is shown.
            If Not fullFamily Is Nothing Then
                ' The outer loop follows the order of lstFamilyDocId, and for each document id the
                ' first family member with that DocId is copied. Document ids with no matching
                ' member are dropped. The array grows by one slot per match through ReDim
                ' Preserve.
                For i As Integer = 0 To lstFamilyDocId.Count() - 1
                    For Each famember In fullFamily
                        If famember.DocId = lstFamilyDocId(i) Then
                            ReDim Preserve exportFamily(iCntExport)
                            exportFamily(iCntExport) = New SipPatentMember
                            exportFamily(iCntExport) = New SipPatentMember(famember.MemId, famember.DocId, famember.CC, famember.DocNo, famember.KD)
                            iCntExport = iCntExport + 1
                            Exit For
                        End If
                    Next
                Next

                '3) hand fam-members and their filenames to ZipToFolderExport
                If Not PdfExportStarter.isRunning Then
                    ' isRunning is read on the PdfExportStarter type rather than on this instance,
                    ' so a second click during a running export only shows a notice. If no
                    ' document matched, exportFamily is still Nothing when it is passed here.
                    exportStarter.Export(exportFamily, User.Login.ActiveUser.Id)
                Else
                    MsgBox("PDF-Export is already running!", MsgBoxStyle.Information, Application.ProductName)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub ExecuteSearchMore(eSearchMoreIndex As SearchManager.EnumSearchMoreIndex)
        Try

            ' The chosen index becomes the remembered one, so the split button repeats it. The
            ' limit check and caption update below read this field rather than the parameter,
            ' which is why it must be set first.
            If eSearchMoreIndex <> _actSearchMoreButtonIndex Then
                _actSearchMoreButtonIndex = eSearchMoreIndex
            End If

            ' The tile limit applies only in image viewer mode; the list view always runs the
            ' search.
            If ImageViewerIsActive Then
                If TilesCountLimitReached() Then
                    Exit Sub
                End If
            End If

            DisplayHowManyMoreText()
            RunSearchMore(eSearchMoreIndex)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when fetching the current amount would push the displayed tiles past the
    ''' viewer's limit. A missing result counts as 0 shown. For example, with EndIndex 450, an
    ''' amount of 100 and a limit of 500, the total of 550 exceeds the limit and the call returns
    ''' True with a message. A total equal to the limit is still allowed. When no limit is active,
    ''' it returns False before UpdateMenu is called.
    ''' </summary>
    Private Function TilesCountLimitReached() As Boolean
        If Not imViewer.DataContextVM.IsTilesCountLimited Then Return False

        Dim bLimitReached As Boolean = False

        Dim curDspTilesCount As Integer = 0 '#of sorted images that are yet behind the limit
        If Not m_result Is Nothing Then curDspTilesCount = m_result.EndIndex
        Dim _MoreTilesAmount As Integer = SearchManager.HowManyMorePatents(_actSearchMoreButtonIndex)
        Dim maxDspTilesCount = imViewer.DataContextVM.LimitTilesCount
        If curDspTilesCount + _MoreTilesAmount > maxDspTilesCount Then
            bLimitReached = True
            ' The %string1% placeholder in the resource text is replaced with the limit value.
            MsgBox(LngSelect.My.Resources.strings.maxNofDisplayedTiles.Replace("%string1%", maxDspTilesCount.ToString()), MsgBoxStyle.Information)
        End If
        UpdateMenu(Me.ImageViewerIsActive) 'debug

        Return bLimitReached
    End Function

    ''' <summary>
    ''' Works only when the viewer limits tiles. It walks the amount indices upward from
    ''' eSearchMoreIndex_Default while the integer value stays at or below 4. An item is disabled
    ''' when the viewer is visible and its amount would exceed the limit; otherwise it is
    ''' re-enabled. The switch button ends up disabled only when the default amount's item has been
    ''' disabled.
    ''' </summary>
    Private Sub EnableSearchMoreToolStripMenuItems(ByVal bContextImageViewerVisible As Boolean)
        If imViewer.DataContextVM.IsTilesCountLimited Then
            Dim eMoreAmount As SearchManager.EnumSearchMoreIndex
            Dim reference As String
            Dim more As Integer
            Dim tsmi As ToolStripMenuItem = Nothing

            Dim bLimitMoreButtonDisabled As Boolean = True

            Dim curDspTilesCount As Integer = 0 '#of sorted images that are yet behind the limit
            If Not m_result Is Nothing Then curDspTilesCount = m_result.EndIndex
            Dim maxDspTilesCount As Integer = imViewer.DataContextVM.LimitTilesCount

            eMoreAmount = SearchManager.EnumSearchMoreIndex.eSearchMoreIndex_Default
            Do
                reference = String.Format("+{0}", SearchManager.HowManyMorePatents(eMoreAmount))
                more = SearchManager.HowManyMorePatents(eMoreAmount)
                Dim isMenuItemDisabled As Boolean = (more + curDspTilesCount > maxDspTilesCount)
                ' The non-short-circuit And always evaluates FindSearchMoreToolStripItem, so tsmi
                ' is refreshed on every pass even when the limit condition is False. The ElseIf
                ' below relies on that value.
                If (bContextImageViewerVisible AndAlso isMenuItemDisabled) And FindSearchMoreToolStripItem(eMoreAmount, tsmi) Then
                    tsmi.Enabled = False
                    If eMoreAmount = SearchManager.EnumSearchMoreIndex.eSearchMoreIndex_Default Then bLimitMoreButtonDisabled = False
                ElseIf tsmi IsNot Nothing AndAlso tsmi.Text = reference Then
                    tsmi.Enabled = True
                End If
                ' Adding 1 to the enum moves to the next amount index; the loop condition compares
                ' its integer value.
                eMoreAmount += 1
            Loop While CInt(eMoreAmount) <= 4
            ToolStripButtonSearchMoreSwitch.Enabled = bLimitMoreButtonDisabled
        End If
    End Sub

    ''' <summary>
    ''' Finds the drop-down entry whose Text equals "+N", where N comes from HowManyMorePatents, so
    ''' item captions must keep exactly that format. Entries that are not ToolStripMenuItem, such as
    ''' separators, are skipped. When it returns False, tsmi holds the last menu item examined, or
    ''' Nothing if there were none.
    ''' </summary>
    Private Function FindSearchMoreToolStripItem(ByVal amountIdx As SearchManager.EnumSearchMoreIndex, ByRef tsmi As ToolStripMenuItem) As Boolean
        tsmi = Nothing
        Dim reference As String = String.Format("+{0}", SearchManager.HowManyMorePatents(amountIdx))
        For Each toolStripItem As ToolStripItem In Me.ToolStripDropDownButtonSearchMore.DropDownItems
            If TypeOf (toolStripItem) Is ToolStripMenuItem Then
                tsmi = DirectCast(toolStripItem, ToolStripMenuItem)
                If tsmi.Text = reference Then Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Shows the current amount on the drop-down caption and the switch button tooltip. For
    ''' example, if HowManyMorePatents returns 500, both read "+500".
    ''' </summary>
    Private Sub DisplayHowManyMoreText()
        Dim more As Integer
        Dim reference As String

        more = SearchManager.HowManyMorePatents(_actSearchMoreButtonIndex)
        reference = String.Format("+{0}", more)
        Me.ToolStripDropDownButtonSearchMore.Text = reference
        Me.ToolStripButtonSearchMoreSwitch.ToolTipText = reference
    End Sub
    ''' <summary>
    ''' The switch button reruns the search with the most recently chosen amount index.
    ''' </summary>
    Private Sub ToolStripButtonSearchMoreSwitch_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonSearchMoreSwitch.Click
        ExecuteSearchMore(_actSearchMoreButtonIndex)
    End Sub
    ''' <summary>
    ''' These toolbar buttons and the menu items below each pass a fixed index. The actual number of
    ''' patents comes from SearchManager.HowManyMorePatents, not from the handler names.
    ''' </summary>
    Private Sub ToolStripButtonMore50_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonMoreAmount1.Click
        ExecuteSearchMore(SearchManager.EnumSearchMoreIndex.eSearchMoreIndex_Default)
    End Sub
    Private Sub ToolStripButtonMore500_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonMoreAmount2.Click
        ExecuteSearchMore(SearchManager.EnumSearchMoreIndex.eSearchMore_Amount2)
    End Sub

    Private Sub ToolStripButtonMore5000_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonMoreAmount3.Click
        ExecuteSearchMore(SearchManager.EnumSearchMoreIndex.eSearchMore_Amount3)
    End Sub
    Private Sub ToolStripButtonMoreComplete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonMoreComplete.Click
        ExecuteSearchMore(SearchManager.EnumSearchMoreIndex.eSearchMore_Complete)
    End Sub

    Private Sub Next50ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Next50ToolStripMenuItem.Click
        ExecuteSearchMore(SearchManager.EnumSearchMoreIndex.eSearchMoreIndex_Default)
    End Sub

    Private Sub Next500ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Next500ToolStripMenuItem.Click
        ExecuteSearchMore(SearchManager.EnumSearchMoreIndex.eSearchMore_Amount2)
    End Sub

    Private Sub Next5000ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Next5000ToolStripMenuItem.Click
        ExecuteSearchMore(SearchManager.EnumSearchMoreIndex.eSearchMore_Amount3)
    End Sub

    Private Sub NextCompleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextCompleteToolStripMenuItem.Click
        ExecuteSearchMore(SearchManager.EnumSearchMoreIndex.eSearchMore_Complete)
    End Sub

    Private Sub ToolStripButtonCitations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonCitations.Click
        Try
            ' Errors from the citation dialog are shown in a message box instead of leaving the
            ' click handler.
            Glob1.Search.OpenCitationDialog(Nothing, False, False, False)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The Mark* handlers act on the selected members, and the MarkAll* handlers act on GetMemIds.
    ''' The status is written first and RefreshStatus is called afterwards, so the active view
    ''' redraws with the new state.
    ''' </summary>
    Private Sub MarkReadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarkReadToolStripMenuItem.Click
        Try
            Glob1.SetMemStat(GetSelMemIds(), SipPatentMember.ReadStatus.read)
            RefreshStatus()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub MarkUnreadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarkUnReadToolStripMenuItem.Click
        Try
            Glob1.SetMemStat(GetSelMemIds(), SipPatentMember.ReadStatus.unread)
            RefreshStatus()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub MarkNotRelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarkNotRelToolStripMenuItem.Click
        Try
            Glob1.SetMemStat(GetSelMemIds(), SipPatentMember.ReadStatus.notrelevant)
            RefreshStatus()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub MarkAllUnreadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarkAllUnreadToolStripMenuItem.Click
        Try
            ' The MarkAll variants use GetMemIds instead of the selection.
            Glob1.SetMemStat(GetMemIds(), SipPatentMember.ReadStatus.unread)
            RefreshStatus()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub MarkAllReadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarkAllReadToolStripMenuItem.Click
        Try
            Glob1.SetMemStat(GetMemIds(), SipPatentMember.ReadStatus.read)
            RefreshStatus()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub MarkAllNotRelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarkAllNotRelToolStripMenuItem.Click
        Try
            Glob1.SetMemStat(GetMemIds(), SipPatentMember.ReadStatus.notrelevant)
            RefreshStatus()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Refreshes only the active view, either the image viewer or the download list, and reports
    ''' that view's item count as the progress status.
    ''' </summary>
    Public Sub RefreshStatus()
        If ImageViewerIsActive Then
            imViewer.RefreshStatus()
            UpdateProgressStatus(imViewer.DataContextVM.Images.Count)
        Else
            ctrlDwnldLst.RefreshStatus()
            UpdateProgressStatus(ctrlDwnldLst.Rows.Count)
        End If
    End Sub

    ''' <summary>
    ''' Sends the filter refresh to the active view only, using the same choice as RefreshStatus.
    ''' </summary>
    Public Sub FilterUpdateList()
        If ImageViewerIsActive Then
            imViewer.FilterUpdateList()
        Else
            ctrlDwnldLst.FilterUpdateList()
        End If
    End Sub

    Private Sub CopyMarkedToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyMarkedToolStripMenuItem.Click
        Try
            ' Copies from the download list regardless of which view is active.
            ctrlDwnldLst.CopySelectedRows()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub ClearToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearToolStripMenuItem.Click
        Try
            ' Clears the form first, then the search result in Glob1.Search, then updates the menu
            ' with the image viewer treated as inactive.
            Clear()
            ' Requirement: Clear has to clear ALL results.
            Glob1.Search.ClearResult()
            UpdateMenu(False)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    Private Sub GraphicalAnlToolStripMenuItemAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GraphicalAnlToolStripMenuItemAll.Click
        ' Each graphical-analysis entry passes the member subset it stands for;
        ' ShowGraphicalAnalyse turns that into the matching option on the analysis form.
        ShowGraphicalAnalyse(EMenuAnalyseOption.optAll)
    End Sub
    Private Sub GraphicalAnlToolStripMenuItemSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GraphicalAnlToolStripMenuItemSelected.Click
        ShowGraphicalAnalyse(EMenuAnalyseOption.optSelected)
    End Sub
    Private Sub GraphicalAnlToolStripMenuItemVisible_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GraphicalAnlToolStripMenuItemVisible.Click
        ShowGraphicalAnalyse(EMenuAnalyseOption.optVisible)
    End Sub
    Private Sub GraphicalAnlToolStripMenuItemRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GraphicalAnlToolStripMenuItemRead.Click
        ShowGraphicalAnalyse(EMenuAnalyseOption.optRead)
    End Sub
    Private Sub GraphicalAnlToolStripMenuItemNotRel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GraphicalAnlToolStripMenuItemNotRel.Click
        ShowGraphicalAnalyse(EMenuAnalyseOption.optNotRel)
    End Sub

    Private Sub GraphicalAnlToolStripMenuItemUnread_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GraphicalAnlToolStripMenuItemUnread.Click
        ShowGraphicalAnalyse(EMenuAnalyseOption.optUnread)
    End Sub

    ''' <summary>
    ''' Reuses Glob1.FrmAnalyse when it is not Nothing. Only Nothing is tested, so errors from
    ''' reusing a closed form are reported by the handler below. The option button for the chosen
    ''' subset is checked before the form is shown.
    ''' </summary>
    Private Sub ShowGraphicalAnalyse(ByVal eMenuOpt As EMenuAnalyseOption)
        Try
            ' no need to make new Analyse instance, just call function in Glob1:

            If Glob1.FrmAnalyse Is Nothing Then
                Glob1.FrmAnalyse = New FormAnalyse()
            Else
                Glob1.FrmAnalyse.WindowState = FormWindowState.Normal
            End If

            Select Case eMenuOpt
                Case EMenuAnalyseOption.optAll
                    Glob1.FrmAnalyse.optAll.Checked = True
                Case EMenuAnalyseOption.optSelected
                    Glob1.FrmAnalyse.optSelected.Checked = True
                Case EMenuAnalyseOption.optVisible
                    ' The optVisible menu choice corresponds to the form's optDisplayed option.
                    Glob1.FrmAnalyse.optDisplayed.Checked = True
                Case EMenuAnalyseOption.optRead
                    Glob1.FrmAnalyse.optRead.Checked = True
                Case EMenuAnalyseOption.optUnread
                    Glob1.FrmAnalyse.optUnread.Checked = True
                Case EMenuAnalyseOption.optNotRel
                    Glob1.FrmAnalyse.optNotRel.Checked = True
            End Select

            'Show Form here because Icon handling is done after form is shown ...
            If Not Glob1.FrmAnalyse.Visible Then
                Glob1.FrmAnalyse.Show()
            Else
                Glob1.FrmAnalyse.BringToFront()
            End If

        Catch ex As Exception
            MsgBox("Error in function ShowGraphicalAnalyse: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A serverTabId of 0 is treated as having no search result, and the analysis is refused. The
    ''' chart creator is created lazily and is only stored in Glob1.Analyse when that field is
    ''' empty, so an existing Glob1.Analyse is the one used. Each option passes the result table id
    ''' and 100; every option except All also passes a member id subset.
    ''' </summary>
    Private Sub ShowTopIpcAnalyse(ByVal eMenuOpt As EMenuAnalyseOption)
        Try
            ' no need to make new Analyse instance, just call function in Glob1:
            If Glob1.Search.serverTabId = 0 Then 'check for valid Searchresult
                MsgBox("No valid SearchResult for Analyse", MsgBoxStyle.Critical, Application.ProductName)
                Exit Sub
            End If

            If _analyse Is Nothing Then
                _analyse = New ChartCreator.ChartCreator_Itf
            End If
            If Glob1.Analyse Is Nothing Then
                Glob1.Analyse = _analyse
            End If
            Select Case eMenuOpt
                Case EMenuAnalyseOption.optAll
                    'create IpcList in ObjectIpc, save it in ObjectIpc.lstIpc and 
                    IpcForm = Glob1.Analyse.CreateIpcLst(Glob1.Search.serverTabId, 100)
                Case EMenuAnalyseOption.optSelected
                    IpcForm = Glob1.Analyse.CreateIpcLst(Glob1.Search.serverTabId, 100, GetSelMemIds())
                Case EMenuAnalyseOption.optVisible
                    IpcForm = Glob1.Analyse.CreateIpcLst(Glob1.Search.serverTabId, 100, GetVisibleMemIds())
                Case EMenuAnalyseOption.optRead
                    IpcForm = Glob1.Analyse.CreateIpcLst(Glob1.Search.serverTabId, 100, GetReadMemIds())
                Case EMenuAnalyseOption.optUnread
                    IpcForm = Glob1.Analyse.CreateIpcLst(Glob1.Search.serverTabId, 100, GetUnReadMemIds())
                Case EMenuAnalyseOption.optNotRel
                    IpcForm = Glob1.Analyse.CreateIpcLst(Glob1.Search.serverTabId, 100, GetNotRelMemIds())
            End Select
            ' The returned window is restored if it comes back minimized.
            If IpcForm.WindowState = FormWindowState.Minimized Then IpcForm.WindowState = FormWindowState.Normal
        Catch ex As Exception
            MsgBox("Error in function ShowTopIpcAnalyse: " + ex.Message)
        End Try
    End Sub


    Private Sub TopIpcToolStripMenuItemAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopIpcToolStripMenuItemAll.Click
        ShowTopIpcAnalyse(EMenuAnalyseOption.optAll)
    End Sub
    Private Sub TopIpcToolStripMenuItemSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopIpcToolStripMenuItemSelected.Click
        ShowTopIpcAnalyse(EMenuAnalyseOption.optSelected)
    End Sub

    Private Sub TopIpcToolStripMenuItemVisible_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopIpcToolStripMenuItemVisible.Click
        ShowTopIpcAnalyse(EMenuAnalyseOption.optVisible)
    End Sub
    Private Sub TopIpcToolStripMenuItemRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopIpcToolStripMenuItemRead.Click
        ShowTopIpcAnalyse(EMenuAnalyseOption.optRead)
    End Sub
    Private Sub TopIpcToolStripMenuItemNotRel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopIpcToolStripMenuItemNotRel.Click
        ShowTopIpcAnalyse(EMenuAnalyseOption.optNotRel)
    End Sub
    Private Sub TopIpcToolStripMenuItemUnread_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopIpcToolStripMenuItemUnread.Click
        ShowTopIpcAnalyse(EMenuAnalyseOption.optUnread)
    End Sub

    ''' <summary>
    ''' Same flow as ShowTopIpcAnalyse, but it builds the CPC list through CreateCpcLst and stores
    ''' the window in CpcForm.
    ''' </summary>
    Private Sub ShowTopCpcAnalyse(ByVal eMenuOpt As EMenuAnalyseOption)
        Try
            ' no need to make new Analyse instance, just call function in Glob1:
            If Glob1.Search.serverTabId = 0 Then 'check for valid Searchresult
                MsgBox("No valid SearchResult for Analyse", MsgBoxStyle.Critical, Application.ProductName)
                Exit Sub
            End If

            If _analyse Is Nothing Then
                _analyse = New ChartCreator.ChartCreator_Itf
            End If
            If Glob1.Analyse Is Nothing Then
                Glob1.Analyse = _analyse
            End If
            Select Case eMenuOpt
                Case EMenuAnalyseOption.optAll
                    CpcForm = Glob1.Analyse.CreateCpcLst(Glob1.Search.serverTabId, 100)
                Case EMenuAnalyseOption.optSelected
                    CpcForm = Glob1.Analyse.CreateCpcLst(Glob1.Search.serverTabId, 100, GetSelMemIds())
                Case EMenuAnalyseOption.optVisible
                    CpcForm = Glob1.Analyse.CreateCpcLst(Glob1.Search.serverTabId, 100, GetVisibleMemIds())
                Case EMenuAnalyseOption.optRead
                    CpcForm = Glob1.Analyse.CreateCpcLst(Glob1.Search.serverTabId, 100, GetReadMemIds())
                Case EMenuAnalyseOption.optUnread
                    CpcForm = Glob1.Analyse.CreateCpcLst(Glob1.Search.serverTabId, 100, GetUnReadMemIds())
                Case EMenuAnalyseOption.optNotRel
                    CpcForm = Glob1.Analyse.CreateCpcLst(Glob1.Search.serverTabId, 100, GetNotRelMemIds())
            End Select
            ' The returned CPC window is restored if it comes back minimized.
            If CpcForm.WindowState = FormWindowState.Minimized Then CpcForm.WindowState = FormWindowState.Normal
        Catch ex As Exception
            MsgBox("Error in function ShowTopCpcAnalyse: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The CPC menu entries handled here pass the All and Selected options.
    ''' </summary>
    Private Sub TopCpcToolStripMenuItemAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopCPCToolStripMenuItemAll.Click
        ShowTopCpcAnalyse(EMenuAnalyseOption.optAll)
    End Sub
    Private Sub TopCpcToolStripMenuItemSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopCPCToolStripMenuItemSelected.Click
        ShowTopCpcAnalyse(EMenuAnalyseOption.optSelected)
    End Sub

End Class
