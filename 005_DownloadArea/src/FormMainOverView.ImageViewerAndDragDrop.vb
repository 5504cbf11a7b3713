' Handles the image viewer toolbar, the switch between start page and download list, loading of
' dropped results and searches, the timed slide show and the follow-up after the options dialog
' closes. The zoom buttons share the _bIsKeyDetectBusy flag between their Click handlers and a
' background hold-to-repeat thread, so only one zoom path runs at a time. Dropped data is routed
' by its format to a patent-number search, a result or search file, a search history entry, a
' server tab or a public segment. Results end in LoadResultSet, which may first ask whether to
' compare with the result already open. The slide show uses a System.Timers.Timer whose Elapsed
' handler moves to the form thread and selects the next patent until the end of the list.
Imports System.Threading
Imports System.Timers

Imports System.Windows.Controls.DataVisualization.Charting
Imports System.Windows.Controls
Imports System.Windows.Media

Imports Common
Imports Common.Controls
Imports Common.Data
Imports Common.Data.XML
Imports Common.FormHosts
Imports IxsaLix.Types

Imports DocumentLinkBrowser
Imports DocumentLinkBrowser.Types

Imports InavBasics
Imports RentaRia
Imports INavOptions
Imports InavOptionsUi

Imports Shortcuts

Imports SearchArea

Imports SIP.Core
Imports SIPSearchResultSet

Imports VelneZa
Imports VelneZa.Types.Basic

Imports SIPServerTreeWPF.ServerTabDragBorder
Imports SipTextSearch

Imports TextHighlighting

Partial Public Class FormMainOverView
    Inherits InavBaseForm

#Region "Fenster nach der Anzeige des Patentviewers wieder einblenden"

    ''' <summary>
    ''' Fenster, die bei der Anzeige des Bildes bzw. PatentViews automatisch ausgeblendet werden, wieder einblenden, falls sie
    ''' verdeckt waren.
    ''' Da immer nur eins der ausgeblendeten Fenster das Bild oder die PatentView überdeckt, ist es sinnlos, da nach
    ''' Sichtbarkeit zu prüfen.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub WiederEinblenden_OffenerFenster()
        ' History
        If SearchHistory.Instance.HistoryForm IsNot Nothing AndAlso m_HistoryFormIsHidden Then
            ' Each block restores one window only when it still exists and its m_...IsHidden flag
            ' is set, then clears the flag so a later call does not show it again until it is
            ' hidden anew. If a window is already visible, its block is skipped and its flag stays
            ' set. The history window is the only one not tested for visibility first, and it is
            ' shown through the WPF Visibility property.
            SearchHistory.Instance.HistoryForm.Visibility = Windows.Visibility.Visible
            m_HistoryFormIsHidden = False
        End If

        ' The folder forms are WPF windows too, hence IsVisible and Visibility instead of the
        ' WinForms Visible property.
        If FolderAssignForm IsNot Nothing AndAlso m_FolderAssignIsHidden _
            AndAlso Not FolderAssignForm.IsVisible Then
            FolderAssignForm.Visibility = Windows.Visibility.Visible
            m_FolderAssignIsHidden = False
        End If

        If FolderAdministrationForm IsNot Nothing AndAlso m_FolderAdministrationIsHidden _
            AndAlso Not FolderAdministrationForm.IsVisible Then
            FolderAdministrationForm.Visibility = Windows.Visibility.Visible
            m_FolderAdministrationIsHidden = False
        End If

        If MeGlob.Glob1.Search.IsSearchAreaDialogExisting() _
            AndAlso m_SearchDialogIsHidden _
            AndAlso Not SearchArea.SearchAreaDialog.Default.Visible Then

            SearchArea.SearchAreaDialog.Default.Visible = True
            m_SearchDialogIsHidden = False
        End If

        If MeGlob.Glob1.Search.ResearchOverview IsNot Nothing _
            AndAlso m_SearchExplorerIsHidden _
            AndAlso Not MeGlob.Glob1.Search.ResearchOverview.Visible Then

            MeGlob.Glob1.Search.ResearchOverview.Visible = True
            m_SearchExplorerIsHidden = False
        End If

        If MeGlob.Glob1.SemanticSrch IsNot Nothing _
            AndAlso m_CleverSearchIsHidden _
            AndAlso Not MeGlob.Glob1.SemanticSrch.Visible Then

            MeGlob.Glob1.SemanticSrch.Visible = True
            m_CleverSearchIsHidden = False
        End If

        If MeGlob.Glob1.m_FormResultSetOverview IsNot Nothing _
            AndAlso m_ResultsetIsHidden _
            AndAlso Not MeGlob.Glob1.m_FormResultSetOverview.Visible Then

            MeGlob.Glob1.m_FormResultSetOverview.Visible = True
            m_ResultsetIsHidden = False
        End If

        If MeGlob.Glob1.PatentView IsNot Nothing _
            AndAlso m_DetailAnsichtIsHidden _
            AndAlso Not MeGlob.Glob1.PatentView.Visible Then

            MeGlob.Glob1.PatentView.Visible = True
            m_DetailAnsichtIsHidden = False
        End If

        If ApplicantForm IsNot Nothing _
            AndAlso m_ApplicantIsHidden _
            AndAlso Not ApplicantForm.Visible Then

            ApplicantForm.Visible = True
            m_ApplicantIsHidden = False
        End If

        If ApplicantRelation IsNot Nothing _
            AndAlso m_ApplicantRelationIsHidden _
            AndAlso Not ApplicantRelation.Visible Then

            ApplicantRelation.Visible = True
            m_ApplicantRelationIsHidden = False
        End If

        If KeyWords.KeyWords_Itf.dlg IsNot Nothing _
            AndAlso m_WordCountIsHidden _
            AndAlso Not KeyWords.KeyWords_Itf.dlg.Visible Then

            KeyWords.KeyWords_Itf.dlg.Visible = True
            m_WordCountIsHidden = False
        End If

        ' CpcForm is tied to the m_TpcIsHidden flag.
        If CpcForm IsNot Nothing _
            AndAlso m_TpcIsHidden _
            AndAlso Not CpcForm.Visible Then

            CpcForm.Visible = True
            m_TpcIsHidden = False
        End If

        If IpcForm IsNot Nothing _
            AndAlso m_IpcIsHidden _
            AndAlso Not IpcForm.Visible Then

            IpcForm.Visible = True
            m_IpcIsHidden = False
        End If

        If FormTopAppUserClass IsNot Nothing _
            AndAlso m_AppUserIsHidden _
            AndAlso Not FormTopAppUserClass.Visible Then

            FormTopAppUserClass.Visible = True
            m_AppUserIsHidden = False
        End If

        If FormTopAppAutoClass IsNot Nothing _
            AndAlso m_AppAutoIsHidden _
            AndAlso Not FormTopAppAutoClass.Visible Then

            FormTopAppAutoClass.Visible = True
            m_AppAutoIsHidden = False
        End If

        If MeGlob.Glob1.FrmAnalyse IsNot Nothing _
            AndAlso m_GrafAnlIsHidden _
            AndAlso Not MeGlob.Glob1.FrmAnalyse.Visible Then

            MeGlob.Glob1.FrmAnalyse.Visible = True
            m_GrafAnlIsHidden = False
        End If

        ' The family chart and citation tree windows are reached through shared instance fields of
        ' their own classes.
        If SIPFamilyChart.FormFamilyChart.FormFamilyChartInstance IsNot Nothing _
            AndAlso m_FamilyDiagrammIsHidden _
            AndAlso Not SIPFamilyChart.FormFamilyChart.FormFamilyChartInstance.Visible Then

            SIPFamilyChart.FormFamilyChart.FormFamilyChartInstance.Visible = True
            m_FamilyDiagrammIsHidden = False
        End If

        If SIPCitationTree.frmShwTree.FormfrmShwTreeInstance IsNot Nothing _
            AndAlso m_CitationTreeIsHidden _
            AndAlso Not SIPCitationTree.frmShwTree.FormfrmShwTreeInstance.Visible Then

            SIPCitationTree.frmShwTree.FormfrmShwTreeInstance.Visible = True
            m_CitationTreeIsHidden = False
        End If

        If FormAllCommentHistory.Instance IsNot Nothing _
            AndAlso m_CommentHistoryIsHidden _
            AndAlso Not FormAllCommentHistory.Instance.Visible Then

            FormAllCommentHistory.Instance.Visible = True
            m_CommentHistoryIsHidden = False
        End If

        If MeGlob.Glob1.FrmExcelExport IsNot Nothing _
            AndAlso m_ExcelExportIsHidden _
            AndAlso Not MeGlob.Glob1.FrmExcelExport.Visible Then

            MeGlob.Glob1.FrmExcelExport.Visible = True
            m_ExcelExportIsHidden = False
        End If

        If MeGlob.Glob1.FrmWordExport IsNot Nothing _
            AndAlso m_WordExportIsHidden _
            AndAlso Not MeGlob.Glob1.FrmWordExport.Visible Then

            MeGlob.Glob1.FrmWordExport.Visible = True
            m_WordExportIsHidden = False
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Declares the GDI DeleteObject function under another name; ConvertBitmap uses it to free the
    ''' handle created by GetHbitmap.
    ''' </summary>
    Private Declare Function DeleteGdiObject Lib "gdi32.dll" Alias "DeleteObject" (ByVal hObject As IntPtr) As Boolean

    ''' <summary>
    ''' Copies a GDI+ Bitmap into a WPF BitmapSource. GetHbitmap creates a new GDI bitmap handle
    ''' owned by the caller. CreateBitmapSourceFromHBitmap copies its pixels with no palette
    ''' (IntPtr.Zero), the whole area (Int32Rect.Empty) and default size options. Because of that
    ''' copy, the handle can be released in Finally even when the conversion throws. Without the
    ''' DeleteObject call, every conversion would leave a GDI handle behind.
    ''' </summary>
    Public Function ConvertBitmap(ByVal source As Bitmap) As System.Windows.Media.Imaging.BitmapSource
        Dim hBitmap As IntPtr = source.GetHbitmap()

        Try
            Dim wpfBitmap = System.Windows.Interop.Imaging.CreateBitmapSourceFromHBitmap( _
               hBitmap, IntPtr.Zero, Windows.Int32Rect.Empty, _
               System.Windows.Media.Imaging.BitmapSizeOptions.FromEmptyOptions())
            Return wpfBitmap
        Finally
            DeleteGdiObject(hBitmap)
        End Try
    End Function

    ''' <summary>
    ''' Macht die Einstellung und führt alle nötigen Aufrufe durch: Menügrafik und Neueinzeichnung
    ''' </summary>
    ''' <param name="isEnabled">Soll das Highlighting angezogen sein?</param>
    ''' <remarks>Vergl. Ini VerfKat Highligthing</remarks>
    Public Sub SetHighlightingEnabled(ByVal isEnabled As Boolean)
        ' Keeps the menu check, the stored option and the display in step. The full text in the
        ' patent view is redrawn only while that view is visible, and the download list gets the
        ' setting only while the image viewer is not active.
        HighlightingToolStripMenuItem.Checked = isEnabled
        SipInavOptions.MarkSearchWords = isEnabled
        If MeGlob.Glob1.PatentView.Visible Then
            MeGlob.Glob1.PatentView.ReShowFullText()
        End If
        If Not ImageViewerIsActive Then
            ctrlDwnldLst.SetHighlightingEnabled(isEnabled)
        End If
    End Sub

#Region "Keystrokes Vergrößern und Verkleinern"

    Private Sub ToolStripButtonDashBoard_Click( _
    ByVal sender As Object,
    ByVal e As System.EventArgs) _
    Handles ToolStripButtonDashBoard.Click

        ' The dashboard button toggles between start page and download list.
        StartPageMenuClick()
    End Sub

    Private Sub ToolStripButtonZoomUp_Click( _
    ByVal sender As Object,
    ByVal e As System.EventArgs) _
    Handles ToolStripButtonZoomUp.Click
        ' _bIsKeyDetectBusy is shared with the MouseDown handlers and THREAD_KeyDetect. The press
        ' starts the hold-to-repeat thread before the Click arrives, and the Click is skipped
        ' while that thread still holds the flag. If the thread finds the button already released,
        ' it zooms nothing and frees the flag, so the Click does the single step.
        If (Not _bIsKeyDetectBusy) Then
            _bIsKeyDetectBusy = True
            Try
                imViewer.EnlargeImages()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            ' The Catch above handles every error, so the flag is also cleared after a failed
            ' zoom.
            _bIsKeyDetectBusy = False
        End If
    End Sub

    Private Sub ToolStripButtonZoomDown_Click( _
    ByVal sender As Object,
    ByVal e As System.EventArgs) _
    Handles ToolStripButtonZoomDown.Click
        ' Same guard and reset as the zoom-up handler, for downsizing.
        If (Not _bIsKeyDetectBusy) Then
            _bIsKeyDetectBusy = True
            Try
                imViewer.DownsizeImages()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            _bIsKeyDetectBusy = False
        End If
    End Sub

    Private Sub ToolStripButtonExitImager_Click( _
        ByVal sender As Object,
        ByVal e As System.EventArgs) _
    Handles ToolStripButtonExitImager.Click
        ' If you click the image in the toolbar toogle the state from one pic per fam -> more pics per fam
        ' This has the desired effect when you start with display one pic per fam you will kick your way through
        ' the different zoom steps until you reach the most zoomed step.
        ' When you click exit image viewer you leave all image modes at once and go back to pic per fam.

        ' Warum wird beim Verlassen des Image Viewers der ResultList-Modus nicht auf $M gestellt???
        Try
            ' The menu check is read before anything changes it. Checked means the viewer is on,
            ' so setOnOff is the new state: a checked item gives False and leaves the viewer.
            Dim setOnOff As Boolean = Not ImageViewerToolStripMenuItem.Checked
            Dim Flag As ResultListViewOptions = ResultListViewOptions.imageViewer

            ' The one-per-family context is switched first, then the imageViewer flag is added to
            ' or removed from the result list view options with the same state.
            Toogle_OnePerFam_ContextImageViewer(setOnOff)

            ' Flag > 0 compares the enum value with zero, so an imageViewer value of 0 would leave
            ' the options unchanged.
            If Flag > 0 Then
                If setOnOff Then
                    AddResultListViewOption(Flag)
                Else
                    RemResultListViewOption(Flag)
                End If
            End If

            ' Menu checks and the filtered list are refreshed after the option change so both
            ' reflect the new mode.
            SetViewChecks()
            FilterUpdateList()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub ToolStripButtonFireZoomDown( _
    ByVal sender As Object,
    ByVal e As System.EventArgs) _
                            Handles ToolStripButtonZoomDown.MouseDown
        If Not _bIsKeyDetectBusy Then
            _bIsKeyDetectBusy = True
            ' The repeat loop runs on its own STA thread, so the UI thread stays free to deliver
            ' the button release. The busy flag is set before the thread starts, so a second press
            ' or the following Click cannot start another zoom path.
            th_startkeydetection = New Thread(Sub() THREAD_KeyDetect(False))
            th_startkeydetection.Name = "KeyDetect"
            th_startkeydetection.SetApartmentState(ApartmentState.STA)
            th_startkeydetection.Start()
        End If
    End Sub

    Private Sub ToolStripButtonFireZoomUp(
    ByVal sender As Object,
    ByVal e As System.EventArgs) _
                            Handles ToolStripButtonZoomUp.MouseDown
        If Not _bIsKeyDetectBusy Then
            _bIsKeyDetectBusy = True
            ' Same as the zoom-down press, but the thread enlarges.
            th_startkeydetection = New Thread(Sub() THREAD_KeyDetect(True))
            th_startkeydetection.Name = "KeyDetect"
            th_startkeydetection.SetApartmentState(ApartmentState.STA)
            th_startkeydetection.Start()
        End If
    End Sub

    Private Sub THREAD_KeyDetect(ByVal bEnlarge As Boolean)
        Try
            ' Polls the shared Control.MouseButtons state and runs one zoom step every 500 ms
            ' while the left button is held. iCount caps the steps even if the button stays down.
            ' For example, with MaxSizingSteps 5 the loop zooms 6 times (iCount 1 to 6, exiting
            ' when 6 > 5), which takes about 3 seconds.
            Dim bispressed As Boolean = (MouseButtons And MouseButtons.Left) = MouseButtons.Left
            Dim iCount As Integer = 0
            Dim iMaxSteps As Integer = imViewer.DataContextVM.MaxSizingSteps
            While bispressed
                If bEnlarge Then
                    imViewer.EnlargeImages()
                Else
                    imViewer.DownsizeImages()
                End If
                System.Threading.Thread.Sleep(500)
                bispressed = (MouseButtons And MouseButtons.Left) = MouseButtons.Left
                iCount += 1
                If iCount > iMaxSteps Then
                    Exit While
                End If
            End While
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            ' Cleared in Finally so the zoom buttons work again even after an exception, which is
            ' shown to the user.
            _bIsKeyDetectBusy = False
        End Try
    End Sub

#End Region


    ''' <summary>
    ''' Springt immer auf den Startseiten-Opening-Punkt, wenn diese nicht angezeigt wird
    ''' und auf Download-Liste, wenn gerade die StartSeite angezeigt wird.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub StartPageMenuClick()
        ' Passes the opposite of the current page state, so each call toggles between start page
        ' and download list.
        Try
            ShowMainView(Not m_bShowStartPage)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Zeigt die Liste der Downloads oder die StartSeite an und versteckt folglich jeweils die andere.
    ''' </summary>
    ''' <param name="bShowStartPage"></param>
    ''' <remarks></remarks>
    Private Sub ShowMainView(bShowStartPage As Boolean)
        ' The target state is stored before any thread switch because INVOKE_ShowMainView reads it
        ' from this field, not from a parameter.
        m_bShowStartPage = bShowStartPage

        ' The list control's thread is checked first, then the form's. When either needs
        ' marshalling, the call is made synchronously through Invoke and this method returns.
        If ctrlDwnldLst.InvokeRequired Then
            ctrlDwnldLst.Invoke(New MethodInvoker(Sub() INVOKE_ShowMainView()))
            Return
        End If

        If InvokeRequired Then
            Invoke(New MethodInvoker(Sub() INVOKE_ShowMainView()))
            Return
        End If

        INVOKE_ShowMainView()
    End Sub

    ''' <summary>
    ''' Swaps which of the two views is a child of the form. SetChildIndex 0 moves the added control
    ''' to the front of the z-order, so it is drawn above the other children.
    ''' </summary>
    Private Sub INVOKE_ShowMainView()
        If m_bShowStartPage Then
            Controls.Remove(ctrlDwnldLst)
            With Controls
                .Add(m_StartPage)
                .SetChildIndex(m_StartPage, 0)
            End With

            m_StartPage.Show()
        Else
            Controls.Remove(m_StartPage)
            With Controls
                .Add(ctrlDwnldLst)
                .SetChildIndex(ctrlDwnldLst, 0)
            End With

            ctrlDwnldLst.Visible = True
            ' The start page is hidden through BeginInvoke when it belongs to another thread; that
            ' call does not wait.
            If m_StartPage.InvokeRequired Then
                m_StartPage.BeginInvoke(New MethodInvoker(Sub() m_StartPage.Visible = False))
            Else
                m_StartPage.Visible = False
            End If
        End If

        ' Menu entries are updated after the swap, whichever view is now shown.
        UpdateMenu(False)
    End Sub

    ''' <summary>
    ''' Blendet den StartPage-Reiter aus
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub HideStartPage()
        ' Does nothing when no start page has been created.
        If m_StartPage IsNot Nothing Then
            m_StartPage.Hide()
        End If
    End Sub

#Region "Laden von Extern per Drag and Drop"

    Private Sub ctrlDwnldLst_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ctrlDwnldLst.CellClick
        ' Opens the preview only for data rows (RowIndex -1 is the header), only in colDocNo, and
        ' not when the click hit the cell's small arrow area. The DirectCast expects the cells of
        ' that column to be SipDropDownCell and throws InvalidCastException otherwise.
        If e.RowIndex > -1 AndAlso e.ColumnIndex = ctrlDwnldLst.Columns("colDocNo").Index _
            AndAlso Not DirectCast(ctrlDwnldLst.Rows(e.RowIndex).Cells(e.ColumnIndex), SipDropDownCell).MouseOnSmallArrowRect Then
            MeGlob.Glob1.Search.ShowPatentPreView()
        End If
    End Sub


    Private Sub ctrlDwnldLst_SubTextDoubleClick(ByVal row As SipViewRow, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ctrlDwnldLst.SubTextDoubleClick
        ' Double-clicking the sub-text of a row opens the same preview as a click on the document
        ' number.
        MeGlob.Glob1.Search.ShowPatentPreView()
    End Sub

    Private Sub ctrlDwnldLst_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ctrlDwnldLst.DragDrop
        ' dragLoad separates the custom formats from plain text or file lists. It is set when any
        ' of the four custom formats is present, and only while it stays False is the drop read as
        ' text or files.
        Dim dragLoad As Boolean = False
        'drop new result in the FormMainOverView
        'normaly a new result is draged out of SIPServerTreeView (dragg/drop normal search, extended search and public segment)
        If e.Data.GetDataPresent("serverTabId") Then ' the key of a diffusing serverTab valid for all users 
            dragLoad = True
        ElseIf e.Data.GetDataPresent("publicSegment") Then ' the key of a public Segment valid for all users 
            dragLoad = True
        ElseIf e.Data.GetDataPresent("searchObject") Then
            dragLoad = True
        ElseIf e.Data.GetDataPresent("shEntryToLoad") Then
            dragLoad = True
        End If


        If Not dragLoad Then
            If e.Data.GetDataPresent(DataFormats.Text) Then
                ' Text is read as patent numbers, but text equal to the list's current sub-text
                ' selection is ignored. Otherwise the parsed numbers become a search condition.
                ' After a successful server search, GetServerTab reads the server tab id from
                ' ErgSatz, and LoadResultSet opens that tab with a history entry.
                Dim searchTerm As String = e.Data.GetData(DataFormats.Text).ToString
                Dim condi As String = ""
                Dim ErgSatz As String = ""
                If Not (SubTextSelectionEquals(searchTerm)) Then
                    condi = ConditionMaker.CreatePatNoCondition(SearchArea.PatentNumberParser.GetPatNoList(searchTerm), 0)
                    If MeGlob.Glob1.Server.ExecutePatNoSearch(condi, ErgSatz) Then
                        LoadResultSet(New IxsaLix.Types.TypeResult(GetServerTab(ErgSatz), ""), True) ' als Kriterium muss "NewSearch" genuegen
                    End If
                End If
            ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
                ' Only the first dropped file is used, and its extension is tested with
                ' case-sensitive EndsWith. A .irs file loads a saved result set with a history
                ' entry, and a .isf file runs a saved search. Other files, or upper-case
                ' extensions, are ignored.
                Dim z() As String
                z = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())
                If z IsNot Nothing AndAlso z.Length > 0 Then
                    Dim myFile As String = z(0) ' only the first file
                    If myFile.EndsWith(".irs") Then
                        LoadResultSet(VelneZa.ResultSet.ResulSet.Instance.ResultFromFile(myFile), True)
                    ElseIf myFile.EndsWith(".isf") Then
                        Dim so As IxsaLix.Types.Search.Object = MeGlob.Glob1.Search.GetSearchObjectFromFile(myFile)
                        MeGlob.Glob1.Search.RunStdSearch(so, False)
                    End If
                End If
            End If
            Exit Sub
        ElseIf e.Data.GetDataPresent("searchObject") Then
            Dim so As IxsaLix.Types.Search.Object = e.Data.GetData("searchObject")
            MeGlob.Glob1.Search.RunStdSearch(so, False)
            Exit Sub
        ElseIf e.Data.GetDataPresent("shEntryToLoad") Then
            ' The history id arrives as text and non-numeric ids are ignored. Only entries of type
            ' search are run, and the search object is looked up by the same id as an Int64.
            Dim SHIdToLoad As String = e.Data.GetData("shEntryToLoad").ToString
            If IsNumeric(SHIdToLoad) Then
                Dim BasEty As History.Entry.Base = SearchHistory.Instance.GetEntryFromShId(CInt(SHIdToLoad))
                If BasEty IsNot Nothing AndAlso BasEty.EtyType = History.Entry.EntryType.search Then
                    ' jetzt aus der Suchhistory das Suchobjekt
                    Dim SearchObject As IxsaLix.Types.Search.Object = SearchHistory.Instance.GetSearchObject(Convert.ToInt64(SHIdToLoad))
                    If SearchObject IsNot Nothing Then
                        MeGlob.Glob1.Search.RunStdSearch(SearchObject, False)
                    End If
                End If
            End If
            Exit Sub
        ElseIf e.Data.GetDataPresent("serverTabId") Then ' normaly a new search result is draged out of SIPServerTreeView
            ' Only positive server tab ids load; a zero or negative id ends the handler without
            ' action. MakeSHEntry reads the noSHEntry flag from the same drag data.
            Dim serverTabId As Long = Convert.ToInt64(e.Data.GetData("serverTabId"))
            If serverTabId > 0 Then
                LoadResultSet(New IxsaLix.Types.TypeResult(serverTabId, ""), MakeSHEntry(DirectCast(e.Data, System.Windows.Forms.DataObject)))
                Exit Sub
            End If

        ElseIf e.Data.GetDataPresent("publicSegment") Then ' normaly a new publick segment result is draged out of SIPServerTreeView
            Dim publicSegment As Long = Convert.ToInt64(e.Data.GetData("publicSegment"))
            ' Segment ids below 100000000 are ignored.
            If publicSegment >= 100000000 Then
                LoadPublicSegmentPatents(MeGlob.Glob1.PubSgtPool.GetSegment(publicSegment))
                Exit Sub
            End If
        End If
    End Sub

    Private Function GetServerTab(ByVal inSearchResult As String) As Long
        ' Parses the XML search answer and returns the svrTabId value of its info table. If the
        ' XML is invalid or has no info table, Return Nothing yields 0 for a Long.
        Dim SearchData As Common.Data.XML.Manager = New Common.Data.XML.Manager(inSearchResult)
        If SearchData.IsValid AndAlso SearchData.SetTable("info") Then
            Return SearchData.ValNum("svrTabId")
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Macht den Aufruf Clients.ControlClients....LoadResultSet von jeder erstereichbaren Stelle
    ''' </summary>
    ''' <param name="inRst"></param>
    ''' <param name="inMakeShEntry"></param>
    ''' <remarks>Vgl SearchManager.ExecuteSerialBualLoop Aufruf</remarks>
    Public Sub LoadResultSet(ByVal inRst As IxsaLix.Types.TypeResult, ByVal inMakeShEntry As Boolean)
        ' r starts as none and is set only by the compare dialog.
        Dim r As FormCompareResultSet.ResultOp = FormCompareResultSet.ResultOp.none
        ' We can not use the call from SearchManager, because Searchmanager.ResultSet should Contain
        ' the old rst, and we need the crrent one for compare
        If (MeGlob.Glob1.Search.serverTabId > 0) Then
            If MeGlob.Glob1.Search.serverTabId <> inRst.Key Then
                r = MeGlob.Glob1.Search.ShowCompareResultSetDialog(MeGlob.Glob1.Search.serverTabId, inRst.Key)
                ' On open, a history entry is requested only when the caller asked for one and the
                ' key is already in ResultSets; otherwise the result opens without a new entry.
                ' And evaluates both sides, so ContainsKey runs even when inMakeShEntry is False.
                If r = FormCompareResultSet.ResultOp.open Then
                    ' Nov2020 replaces Aug2020 Bug "Suchhistory wird nach doppeltem Aufruf durch Drag Drop falsch"
                    If (inMakeShEntry And VelneZa.ResultSet.ResulSet.Instance.ResultSets.ContainsKey(inRst.Key)) Then
                        ' make History entry; if necessary make a new one
                        MeGlob.Glob1.Search.LoadResultSet(inRst, "", True, 0, "")
                    Else
                        ' History entry is in allready, just open the result
                        MeGlob.Glob1.Search.LoadResultSet(inRst, "", False, 0, "")
                    End If


                Else
                    ' Any other choice, including none, goes to CompareResultSet with the new
                    ' result and the current one rebuilt from serverTabId.
                    MeGlob.Glob1.Search.CompareResultSet(r, inRst, New IxsaLix.Types.TypeResult(CLng(MeGlob.Glob1.Search.serverTabId), ""))
                End If
            End If

        ElseIf inRst.Key > 0 Then
            ' With no open result, only keys above zero load, so key 0 with nothing open does
            ' nothing. inMakeShEntry decides whether a history entry is made.
            If inMakeShEntry Then
                ' make History entry; if necessary make a new one
                MeGlob.Glob1.Search.LoadResultSet(inRst, "", True, 0, "")
            Else
                ' History entry is in allready, just open the result
                MeGlob.Glob1.Search.LoadResultSet(inRst, "", False, 0, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ermittelt, ob ein SHEntry gemacht werden soll.
    ''' </summary>
    ''' <param name="d">Das Objekt, aus dem die DragDrop-Infos gezogen werden.</param>
    ''' <returns>True, falls ein SHEntry gemacht werden soll.</returns>
    ''' <remarks>
    ''' Seit erstem Februar 2011 wird in den Dragdrop-DataObjects das Flag "noSHEntry" mit einem Wert
    ''' großer Null geschickt, um explizit keinen SHEntry machen zu lassen. Default-Verhalten ist immer "EntryDef"
    ''' wie bei der Steuerung aus der SHEntryCtrl heraus. Die anderen Werte werden seit dem ersten Februar
    ''' 2011 nicht mehr aus der SearchCtrl hier herein gesteuert. Der Einfachheit halber verschicke ich
    ''' immer Zahlen, auch wenn ich nur die drei Zustände immer default, immer, niemals habe. 
    ''' </remarks>
    Private Function MakeSHEntry(ByVal d As System.Windows.Forms.DataObject) As Boolean
        ' Only a value of exactly 1 after trimming suppresses the entry. A missing flag or any
        ' other value, for example 2 or 0, returns True.
        If d.GetDataPresent("noSHEntry") AndAlso d.GetData("noSHEntry").ToString.Trim.Equals("1") Then
            Return False
        End If
        Return True
    End Function

    Private Sub ctrlDwnldLst_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ctrlDwnldLst.DragEnter
        ' Accepting whatever effect the source allows makes every drag over the list droppable;
        ' DragDrop then decides what to do with the data.
        e.Effect = e.AllowedEffect
    End Sub

#End Region

#Region "Presentation: SlideShowWithSpeed"

    Private Shared Function GetAutoPageTimingSec(eAutoPageTiming As EnumAvailableAutoPageTimings) As Integer
        ' Maps the four interval choices to seconds: default 3, Interval2 5, Interval3 7,
        ' Interval4 10. Any other value throws, and StartAutoPageTimer shows that error in a
        ' message box.
        Select Case eAutoPageTiming
            Case EnumAvailableAutoPageTimings.eAvailableTimingDefault
                Return 3
            Case EnumAvailableAutoPageTimings.eAvailableTimingInterval2
                Return 5
            Case EnumAvailableAutoPageTimings.eAvailableTimingInterval3
                Return 7
            Case EnumAvailableAutoPageTimings.eAvailableTimingInterval4
                Return 10

            Case Else
                Throw New Exception("Error in function 'GetAutoPageTiming': Invalid argument")
        End Select
    End Function

    Private Sub StartAutoPageTimer(eAutoPageTiming As EnumAvailableAutoPageTimings)
        Try
            ' The label is rebuilt only when the interval changes, so a plain resume keeps the
            ' current text.
            If eAutoPageTiming <> _eAutoPageTiming Then
                _eAutoPageTiming = eAutoPageTiming
                DisplaySecondsAutoPageEvent()
            End If

            ' For example, Interval3 gives 7 s * 1000 = 7000 ms per page.
            Dim nCycleTimeMs =
                GetAutoPageTimingSec(Me._eAutoPageTiming) * 1000

            ToolStripButtonAutoPageEventSwitch.Image = My.Resources.pause

            ' The old timer is stopped before a new instance replaces it, so it cannot keep
            ' raising Elapsed. Assigning the field moves the Handles binding to the new timer,
            ' which by default repeats every interval.
            If playTimer IsNot Nothing Then
                playTimer.Stop()
            End If

            playTimer = New System.Timers.Timer(nCycleTimeMs)
            playTimer.Start()

            _bIsPlaying = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub DisplaySecondsAutoPageEvent()
        ' The toolbar button shows the count followed by the first three characters of the
        ' localized seconds word. The tooltip adds a German or English lead text and the full
        ' word. Substring(0, 3) needs a word of at least three characters.
        Dim s0 = LngSelect.My.Resources.strings.seconds
        Dim s = s0.Substring(0, 3)
        Dim sDeutschText = "Automatisch blättern alle"
        Dim sEnglischText = "Auto page all"
        Dim sLanguageDependentText9 =
            If(INavOptions.InavUserIni.Instance.IsGerman(),
                sDeutschText,
                sEnglischText)

        Dim s2 As String =
            String.Format("{0}{1}", GetAutoPageTimingSec(_eAutoPageTiming), s)

        Dim s1 As String =
            String.Format("{0} {1} {2}", sLanguageDependentText9, GetAutoPageTimingSec(_eAutoPageTiming), s0)

        ToolStripDropDownButtonAutoPageEvent.Text = s2
        ToolStripButtonAutoPageEventSwitch.ToolTipText = s1
    End Sub

    Public Sub StopAutoPageTimer()
        Try
            ' Stops the timer without disposing it. The play icon and _bIsPlaying make the switch
            ' button start the show again on its next click.
            ToolStripButtonAutoPageEventSwitch.Image = My.Resources.play

            If playTimer IsNot Nothing Then
                playTimer.Stop()
            End If

            _bIsPlaying = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub ToolStripButtonAutoPageEventSwitch_Click(sender As Object, e As EventArgs) _
        Handles ToolStripButtonAutoPageEventSwitch.Click
        ' A resume uses the interval last stored in _eAutoPageTiming.
        If _bIsPlaying = False Then
            StartAutoPageTimer(_eAutoPageTiming)
        Else
            Me.StopAutoPageTimer()
        End If
    End Sub

    Private Sub ToolStripMenuItemAutoPageTimerInterval1_Click(sender As Object, e As EventArgs) _
        Handles ToolStripMenuItemAutoPageTimerInterval1.Click
        ' Each interval menu item starts the show with its own interval, restarting it if it is
        ' already playing.
        StartAutoPageTimer(EnumAvailableAutoPageTimings.eAvailableTimingDefault)
    End Sub

    Private Sub ToolStripMenuItemAutoPageTimerInterval2_Click(sender As Object, e As EventArgs) _
        Handles ToolStripMenuItemAutoPageTimerInterval2.Click
        StartAutoPageTimer(EnumAvailableAutoPageTimings.eAvailableTimingInterval2)
    End Sub

    Private Sub ToolStripMenuItemAutoPageTimerInterval3_Click(sender As Object, e As EventArgs) _
        Handles ToolStripMenuItemAutoPageTimerInterval3.Click
        StartAutoPageTimer(EnumAvailableAutoPageTimings.eAvailableTimingInterval3)
    End Sub

    Private Sub ToolStripMenuItemAutoPageTimerInterval4_Click(sender As Object, e As EventArgs) _
        Handles ToolStripMenuItemAutoPageTimerInterval4.Click
        StartAutoPageTimer(EnumAvailableAutoPageTimings.eAvailableTimingInterval4)
    End Sub

    Private Sub playTimer_Elapsed(sender As Object, e As ElapsedEventArgs) _
        Handles playTimer.Elapsed

        ' Elapsed arrives on a pool thread, so the whole handler is marshalled to the form's
        ' thread.
        If Me.InvokeRequired Then
            ' Invoke waits for the re-entered call; after it returns, the pool thread leaves, so
            ' the checks below run only on the form thread.
            Me.Invoke(Sub() playTimer_Elapsed(sender, e))
            Return
        Else
            MeGlob.Glob1.SelectNextPatent()
        End If

        ' After moving on, the show stops when nothing is selected, or, in the list view, when the
        ' selected row is the last one. With 10 rows, the tick that selects index 9 stops the
        ' timer. In the image viewer only an empty selection stops it.
        If Me.SelectedPatentCount > 0 Then
            If Not ImageViewerIsActive Then
                If Me.ctrlDwnldLst.SelectedRows(0).Index = Me.ctrlDwnldLst.Rows.Count - 1 Then
                    StopAutoPageTimer()
                End If
            End If
        Else
            StopAutoPageTimer()
        End If
    End Sub

#End Region

#Region "WindowsFormsIntegration"

    ''' <summary>
    ''' The WPF options window is held in a WithEvents field so that its Closed event reaches
    ''' Options_Closed.
    ''' </summary>
    Private WithEvents m_frmOpt2 As InavOptionsUi.FormOptionsWPF


    Private Sub Options_Closed(sender As Object, e As EventArgs) _
        Handles m_frmOpt2.Closed

        ' Work is done only when the view model reports OK; the DataContext must be an
        ' OptionsViewModel for the cast to succeed.
        If DirectCast(m_frmOpt2.DataContext, OptionsViewModel).IsOk Then
            ' Key bindings and menu text are reapplied on every OK, whether or not the language
            ' changed.
            ChangeKeyEvents()
            TranslateMenu()

            If (m_frmOpt2.ChangedLanguage) Then
                ' Each open window that has its own Translate is updated in place.
                If MeGlob.Glob1.Search.IsSearchAreaDialogExisting() Then
                    SearchArea.SearchAreaDialog.Default.Translate()
                End If

                If MeGlob.Glob1.FrmWordExport IsNot Nothing Then
                    MeGlob.Glob1.FrmWordExport.Translate()
                End If

                If MeGlob.Glob1.FrmExcelExport IsNot Nothing Then
                    MeGlob.Glob1.FrmExcelExport.Translate()
                End If

                If MeGlob.Glob1.Search.ResearchOverview IsNot Nothing Then
                    MeGlob.Glob1.Search.ResearchOverview.Translate()
                End If

                If MeGlob.Glob1.m_FormResultSetOverview IsNot Nothing Then
                    MeGlob.Glob1.m_FormResultSetOverview.Translate()
                End If

                If MeGlob.Glob1.PatentView IsNot Nothing Then
                    MeGlob.Glob1.PatentView.Translate()
                End If

                If MeGlob.Glob1.SemanticSrch IsNot Nothing Then
                    MeGlob.Glob1.SemanticSrch.Translate()
                End If

                If ApplicantForm IsNot Nothing Then
                    ApplicantForm.Translate()
                End If

                If ApplicantRelation IsNot Nothing Then
                    ApplicantRelation.Translate()
                End If

                If CpcForm IsNot Nothing Then
                    CpcForm.Translate()
                End If

                If IpcForm IsNot Nothing Then
                    IpcForm.Translate()
                End If

                If FormTopAppUserClass IsNot Nothing Then
                    FormTopAppUserClass.Translate()
                End If

                If FormTopAppAutoClass IsNot Nothing Then
                    FormTopAppAutoClass.Translate()
                End If

                If MeGlob.Glob1.FrmAnalyse IsNot Nothing Then
                    MeGlob.Glob1.FrmAnalyse.Translate()
                End If

                If FormAllCommentHistory.Instance IsNot Nothing Then
                    FormAllCommentHistory.Instance.Translate()
                End If

                ' The windows checked below are not translated here. bTreat stays True only when
                ' none of them is visible; if any is, the user gets the language-changed message
                ' instead.
                Dim bTreat As Boolean = True
                If SearchHistory.Instance.HistoryForm IsNot Nothing AndAlso SearchHistory.Instance.HistoryForm.IsVisible Then
                    bTreat = False
                End If

                If FolderAssignForm IsNot Nothing AndAlso FolderAssignForm.IsVisible Then
                    bTreat = False
                End If

                If FolderAdministrationForm IsNot Nothing AndAlso FolderAdministrationForm.IsVisible Then
                    bTreat = False
                End If

                If KeyWords.KeyWords_Itf.dlg IsNot Nothing AndAlso KeyWords.KeyWords_Itf.dlg.Visible Then
                    bTreat = False
                End If

                If SIPFamilyChart.FormFamilyChart.FormFamilyChartInstance IsNot Nothing AndAlso
                   SIPFamilyChart.FormFamilyChart.FormFamilyChartInstance.Visible Then
                    bTreat = False
                End If


                If SIPCitationTree.frmShwTree.FormfrmShwTreeInstance IsNot Nothing AndAlso
                   SIPCitationTree.frmShwTree.FormfrmShwTreeInstance.Visible Then
                    bTreat = False
                End If
                If Not bTreat Then
                    MsgBox(LngSelect.My.Resources.strings.languageChangedMessage,
                           MsgBoxStyle.Information,
                           MainTitle)
                End If
            End If
        End If
    End Sub

#End Region

End Class
