' Drives the patent view's tool and view menus, its search shortcut buttons, the document comment
' panel and the links out to the family chart, citation tree and document link browser. Server
' data such as the additional field list and the comment status list is fetched on background
' threads, then handed to the UI thread with Invoke. Column visibility is stored as key/value
' pairs in the "PatViewColVisibleList" server option. GetToolItem reads that list when it builds a
' menu item, and the View menu's CheckClicked handler writes to it before uploading all server
' options on a separate thread. The comment Save and Cancel buttons are enabled through
' SetDocCmtAddFldChange, which keeps separate changed flags for the comment text and for the
' additional fields.
Imports VelneZa
Imports VelneZa.SipServerConst
Imports IxsaLix
Imports IxsaLix.Types
Imports IxsaLix.Diagnostics
Imports IxsaLix.Controls

Partial Public Class FormPatentView
    Inherits IxsaLix.Forms.SipSimpleForm

#Region "Events"

#Region "Search Button Click"

    ''' <summary>
    ''' Can be called from any thread, because Invoke runs the update on the form's UI thread and
    ''' blocks until it has finished.
    ''' </summary>
    Private Sub SetSearchButtonEnabled(ByVal isEnabled As Boolean, ByVal ctrl As LngSelect.LocalisedControls.SipToolStripButtonControl)
       
        Me.Invoke(Sub()
                      INVOKE_SetSearchButtonEnabled(isEnabled, ctrl)
                  End Sub)
    End Sub

    Private Sub INVOKE_SetSearchButtonEnabled(ByVal isEnabled As Boolean, ByVal ctrl As LngSelect.LocalisedControls.SipToolStripButtonControl)
        ' If LicenseIsHigher(Premium) is false the button is only hidden, and isEnabled is
        ' ignored.
        If Not Glob.User.LicenseIsHigher(SipLic.Premium) Then
            ctrl.Visible = False
        Else
            ctrl.Enabled = isEnabled
            ' IIf evaluates both branches, so the resource is always loaded, but the loupe image
            ' is shown only while the button is enabled.
            ctrl.Image = CType(IIf(isEnabled, My.Resources.Plus_Loupe, Nothing), System.Drawing.Image)
            ctrl.Refresh()
        End If

    End Sub
   

    ''' <summary>
    ''' Sends the applicant entries as an Id-to-text dictionary built from the drop-down's items.
    ''' </summary>
    Private Sub btnAppToSarch_Click(sender As System.Object, e As System.EventArgs) Handles btnAppToSarch.Click
        RaiseEvent SearchButtonClick(ButtonClickType.SearchAPP, GetDictFromList(lstApplicant))
    End Sub

    Private Sub btnInvToSarch_Click(sender As System.Object, e As System.EventArgs) Handles btnInvToSarch.Click
        RaiseEvent SearchButtonClick(ButtonClickType.SearchINV, GetDictFromList(lstInventor))

    End Sub

    ''' <summary>
    ''' Merges the IPC and CPC entries into one dictionary. IPC items are read first, so on a key
    ''' clash the IPC text is kept and the CPC entry is skipped.
    ''' </summary>
    Private Sub btnIPCToSarch_Click(sender As System.Object, e As System.EventArgs) Handles btnIPCToSarch.Click
        Dim ipc As New Dictionary(Of Integer, String)
        For Each item As System.Windows.Forms.ToolStripItem In lstIpc.Items
            ' Item names must be numeric, or Convert.ToInt32 throws a FormatException.
            If Not ipc.ContainsKey(Convert.ToInt32(item.Name)) Then
                ipc.Add(Convert.ToInt32(item.Name), item.Text)
            End If
        Next
        For Each item As System.Windows.Forms.ToolStripItem In lstCpc.Items
            If Not ipc.ContainsKey(Convert.ToInt32(item.Name)) Then
                ipc.Add(Convert.ToInt32(item.Name), item.Text)
            End If
        Next

        RaiseEvent SearchButtonClick(ButtonClickType.SearchIPC, ipc)
    End Sub

    ''' <summary>
    ''' Keys are the numeric item Names and values are the item Texts. A repeated Name keeps its
    ''' first text, and an empty list gives an empty dictionary.
    ''' </summary>
    Private Function GetDictFromList(ByVal lst As SipDropDownButton) As Dictionary(Of Integer, String)
        Dim arr As New Dictionary(Of Integer, String)
        For Each item As System.Windows.Forms.ToolStripItem In lst.Items
            If Not arr.ContainsKey(Convert.ToInt32(item.Name)) Then
                arr.Add(Convert.ToInt32(item.Name), item.Text)
            End If
        Next
        Return arr

    End Function


#End Region

#End Region

#Region "Init View Handler"


#Region "Init tools menu"

    ''' <summary>
    ''' Builds the Tools menu in a fixed order: PDF, legal status, e-mail, separator, highlighting,
    ''' keywords for Premium only, separator, comment, links, then licence-dependent chart entries
    ''' and an optional prior art entry.
    ''' </summary>
    Private Sub InitToolsMenu()
        Dim additem As ToolStripMenuItem = GetToolItem("itmHL", "Highlighting", btnHLMenu.Image)
        Dim pdfItem As ToolStripMenuItem = GetToolItem("itmPDF", "Original", Me.picDownloadPdf.Image)
        Dim legStatItem As ToolStripMenuItem = GetToolItem("itmLS", LngSelect.LocalisationDb.GetLng(72), picLegStat.Image)
        Dim mailItm As ToolStripMenuItem = GetToolItem("itmEMail", "E-Mail", btnSendPerEMail.Image)
        Dim cmtItem As ToolStripMenuItem = GetToolItem("itmDocCmt", LngSelect.LocalisationDb.GetLng(66), btnDocComment.Image)
        Dim familyChartItem As ToolStripMenuItem = GetToolItem("itmFamChart", LngSelect.LocalisationDb.GetLng(1952), CType(My.Resources.famChart, System.Drawing.Image))
        Dim citTreeItem As ToolStripMenuItem = GetToolItem("itmCitTree", LngSelect.LocalisationDb.GetLng(2637), CType(My.Resources.citTree, System.Drawing.Image))
        Dim cleverSearchItem As ToolStripMenuItem = GetToolItem("itmCleverSearch", LngSelect.LocalisationDb.GetLng(2742), CType(My.Resources.sql_join, System.Drawing.Image))
        Dim keywordsItem As ToolStripMenuItem = GetToolItem("itmKeyWords", LngSelect.LocalisationDb.GetLng(5016), btnKeywordsMenu.Image)
        Dim linkItem As ToolStripMenuItem = GetToolItem("itmLinks", LngSelect.LocalisationDb.GetLng(5017), CType(My.Resources.File_20, System.Drawing.Image))
        Dim itmGooglePAFinder As ToolStripMenuItem = GetToolItem("itmGooglePAFinder", "Google Prior Art Finder", Nothing)
        Me.ToolsToolStripMenuItem.ItemHeight = 22
        Me.ToolsToolStripMenuItem.Items.Add(pdfItem)
        Me.ToolsToolStripMenuItem.Items.Add(legStatItem)
        Me.ToolsToolStripMenuItem.Items.Add(mailItm)
        Me.ToolsToolStripMenuItem.Items.Add(New ToolStripSeparator())
        Me.ToolsToolStripMenuItem.Items.Add(additem)
        ' Keywords is added only for Premium, but its Click handler is attached further down in
        ' every case.
        If LicenceInfo.IsPremium Then Me.ToolsToolStripMenuItem.Items.Add(keywordsItem)
        Me.ToolsToolStripMenuItem.Items.Add(New ToolStripSeparator())
        Me.ToolsToolStripMenuItem.Items.Add(cmtItem)
        Me.ToolsToolStripMenuItem.Items.Add(linkItem)

        ' Professional or Premium users get the family chart, and Premium users also get the
        ' citation tree and clever search after it.
        If (LicenceInfo.IsProfessional Or LicenceInfo.IsPremium) Then
            Me.ToolsToolStripMenuItem.Items.Add(New ToolStripSeparator())
            Me.ToolsToolStripMenuItem.Items.Add(familyChartItem)
            If LicenceInfo.IsPremium Then
                Me.ToolsToolStripMenuItem.Items.Add(citTreeItem)
                Me.ToolsToolStripMenuItem.Items.Add(cleverSearchItem)
            End If
           
        End If
        ' The prior art finder entry is added, and its handler attached, only when the user's
        ' TreeId is 4.
        If Glob.User.TreeId = 4 Then

            Me.ToolsToolStripMenuItem.Items.Add(New ToolStripSeparator())
            Me.ToolsToolStripMenuItem.Items.Add(itmGooglePAFinder)
            AddHandler itmGooglePAFinder.Click, AddressOf itmGooglePAFinder_click
        End If
        ' Handlers are attached to every item, whether or not it was added to the menu, so an item
        ' that is not shown never raises its event.
        AddHandler additem.Click, AddressOf btnHLMenu_Click
        AddHandler pdfItem.Click, AddressOf picDownloadPDF_Click
        AddHandler legStatItem.Click, AddressOf picLegStat_Click
        AddHandler mailItm.Click, AddressOf btnSendPerEMail_Click
        AddHandler cmtItem.Click, AddressOf btnDocComment_Click
        AddHandler keywordsItem.Click, AddressOf btnKeywordsMenu_Click
        AddHandler familyChartItem.Click, AddressOf btnFamilyChart_Click
        AddHandler citTreeItem.Click, AddressOf itmCitTree_Click
        AddHandler cleverSearchItem.Click, AddressOf itmCleverSearch_Click

        AddHandler linkItem.Click, AddressOf picDocLink_Click

    End Sub

    ''' <summary>
    ''' Adds one column per additional field, each one an equal share of the main split's left panel
    ''' width. For example, 600 pixels and 4 fields give 150 each. The field read last is docked
    ''' with Fill so that it takes up the remaining width.
    ''' </summary>
    Private Sub InitAddFldTab(ByVal addFld As VelneZa.AdditionalFieldList)
        ' With no fields the loop never runs, so lastCol stays 0 and "0" is the key passed to
        ' SetColDock.
        Dim lastCol As Long = 0
        For Each kv In addFld.Values
            Me.tabAddFld.AddColumn(kv.Id.ToString, kv.Name, CType(Me.splitMain.Panel1.Width / addFld.Count, Integer))
            lastCol = kv.Id
        Next
        Me.tabAddFld.SetColDock(lastCol.ToString, DockStyle.Fill)
        Me.tabAddFld.InitItems()
    End Sub

    ''' <summary>
    ''' Loads the additional field list off the UI thread so that the server call does not block the
    ''' form.
    ''' </summary>
    Private Sub InitViewMenu()
        Dim thInitViewMenu As New System.Threading.Thread(AddressOf THREAD_InitViewMenu)
        thInitViewMenu.Name = "InitViewMenu"
        thInitViewMenu.Start()
    End Sub
    Private Sub THREAD_InitViewMenu()
        Try
            ' The server call runs on the worker thread; only the UI updates below are marshalled.
            Dim addFld As AdditionalFieldList = InAdditionalField.GetFieldList(Glob.User.Id)
            ' The options are set up before the tab. The full text handler and the View menu
            ' therefore get the field list before the columns are created.
            Me.Invoke(Sub()
                          INVOKE_InitAddFldOptions(addFld)

                      End Sub)
            Me.Invoke(Sub()
                          InitAddFldTab(addFld)
                      End Sub)
        Catch ex As Exception
            Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Fixed family columns are named by their FamilyColumn numeric value and additional fields by
    ''' their Id. Because both names are numeric, GetToolItem sets their check state from the stored
    ''' column visibility.
    ''' </summary>
    Private Sub INVOKE_InitAddFldOptions(ByVal addFld As AdditionalFieldList)
        meFullTextHandler.SetAddFldList(addFld)
        Me.ViewToolStripMenuItem.Items.Add(GetToolItem(CInt(FamilyColumn.LegalStatus).ToString, "Legal Status"))
        Me.ViewToolStripMenuItem.Items.Add(GetToolItem(CInt(FamilyColumn.PDF).ToString, "PDF"))
        Me.ViewToolStripMenuItem.Items.Add(GetToolItem(CInt(FamilyColumn.Link).ToString, "Link"))
        Me.ViewToolStripMenuItem.Items.Add(GetToolItem(CInt(FamilyColumn.ACT_EVENT).ToString, Glob(2397)))
        Me.ViewToolStripMenuItem.Items.Add(GetToolItem(CInt(FamilyColumn.CitAttach).ToString, Glob(2750)))
        Me.ViewToolStripMenuItem.Items.Add(GetToolItem(CInt(FamilyColumn.FamilyMemberCount).ToString, Glob(2419)))

        Me.ViewToolStripMenuItem.Items.Add(New ToolStripSeparator())

        ' Additional fields come after the separator, in the order the field list returns its
        ' Values.
        For Each i In addFld.Values
            Me.ViewToolStripMenuItem.Items.Add(GetToolItem(i.Id.ToString, i.Name))
        Next
    End Sub

    Private Function GetToolItem(ByVal inName As String, ByVal inText As String) As LngSelect.LocalisedControls.ToolStripMenuItem
        Return GetToolItem(inName, inText, Nothing)
    End Function

    ''' <summary>
    ''' Only numeric names are treated as column keys. Names such as "itmPDF" skip the visibility
    ''' lookup and stay unchecked.
    ''' </summary>
    Private Function GetToolItem(ByVal inName As String, ByVal inText As String, ByVal inImg As System.Drawing.Image) As LngSelect.LocalisedControls.ToolStripMenuItem

        Dim appItem As New LngSelect.LocalisedControls.ToolStripMenuItem()
        appItem.Name = inName
        appItem.Text = inText
        If IsNumeric(inName) Then
            appItem.Checked = ColumnVisible(Convert.ToInt32(inName))
        End If
        If inImg IsNot Nothing Then
            appItem.Image = inImg
        End If
        Return appItem
    End Function

    ''' <summary>
    ''' Columns are visible by default. If the option list has several entries for the same key, the
    ''' last one wins. For example, entries (5,0) then (5,1) give True for key 5, and an entry with
    ''' Val2 of 0 or less gives False.
    ''' </summary>
    Public Function ColumnVisible(ByVal colKey As Integer) As Boolean
        Dim sl As New ServerOptionList(Glob.ServerOptions, "PatViewColVisibleList")
        Dim sol() As ServerOptionList.SvrOpt = sl.GetOptionList()
        Dim retVal As Boolean = True
        For Each so In sol
            If so.Val1 = colKey Then
                retVal = so.Val2 > 0
            End If
        Next
        Return retVal
    End Function

#End Region

#End Region

#Region "Update Svr Option"

    ''' <summary>
    ''' Each call starts a new thread, so the caller returns before the upload is done.
    ''' </summary>
    Private Sub UploadServerOptions()
        Dim thUpOpt As New System.Threading.Thread(AddressOf TH_UploadServerOptions)
        thUpOpt.Start()
    End Sub

    Private Sub TH_UploadServerOptions()
        Try
            ' The lock makes overlapping uploads, such as those from quick successive menu clicks,
            ' run one after another instead of at the same time.
            SyncLock meUpldOptLockObj
                Glob.ServerOptions.Upload()
            End SyncLock
        Catch ex As Exception
            Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub
#End Region

#Region "Show columns via menu"

    ''' <summary>
    ''' Stores 1 for checked and 0 for unchecked under the column key taken from the item Name,
    ''' redraws the family table, and then uploads the options in the background.
    ''' </summary>
    Private Sub ViewToolStripMenuItem_CheckClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ViewToolStripMenuItem.CheckClicked
        Try
            Dim sl As New ServerOptionList(Glob.ServerOptions, "PatViewColVisibleList")
            ' sender is read through late binding, so a sender whose Name is not numeric throws
            ' and lands in the Catch.
            Dim i As Integer = Convert.ToInt32(sender.Name)
            Dim checked As Integer = CInt(IIf(CBool(sender.Checked), 1, 0))
            ' The option is written locally first, so UpdateFamilyTable and ColumnVisible see the
            ' new value before the upload finishes.
            sl.AddOption(i, checked)
            UpdateFamilyTable(False)
            UploadServerOptions()
        Catch ex As Exception
            Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

#End Region

#Region "Family Chart"

    Private Sub btnFamilyChart_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The chart interface is created on first use and then reused. This keeps its
        ' PatentChanged and Refresh handlers attached to the same instance.
        If Me._familyChart Is Nothing Then
            _familyChart = New SIPFamilyChart.Itf(Glob.User)
        End If
        _familyChart.ShowFamilyChart(meDocId)
    End Sub

#End Region

#Region "Citation Tree"

    Private Sub itmCitTree_Click(sender As System.Object, e As EventArgs)
        ' The citation tree interface is likewise created once and reused, so its patChange events
        ' keep reaching this form.
        If Me.citTree Is Nothing Then
            citTree = New SIPCitationTree.Itf()
        End If

        citTree.setCitationTree(meMemId, Glob.User)
    End Sub

    ''' <summary>
    ''' An empty docId skips the patent switch, but the form is still shown and focused.
    ''' </summary>
    Private Sub FamilyChart_patChange(ByVal docId As String) Handles _familyChart.PatentChanged
        If docId <> "" Then
            Me.meDocId = CLng(docId)
            ' The shared ViewHandlerID counter is incremented before SwitchPatent, so each switch
            ' receives a new id value.
            Glob.ViewHandlerID += 1
            Me.HostLoadingCircle.Visible = False
            Glob.ViewHandler.SwitchPatent(CLng(docId), meMemId, Glob.ViewHandlerID)
        End If

        If Not Me.Visible Then
            Show()
        End If
        Me.Focus()
    End Sub

    Private Sub CitationTree_patChange(ByVal docid As String, ByVal memid As Integer, ByVal cc As String, ByVal docno As String, ByVal kd As String, ByVal status As Integer) Handles citTree.patChange


        If Not Me.Visible Then
            Show()
        End If

        ' The tree's member, document, country, number and kind values are wrapped in a
        ' ViewParameter, and the update goes through Glob.UpdateView rather than directly through
        ' the view handler.
        Dim vp As New ViewParameter
        vp.Patent = New SipPatentMember(memid, CLng(docid), cc, docno, kd)
        Glob.UpdateView(vp)
     
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Redraws the chart for the current meDocId, then calls EnableAll on the chart.
    ''' </summary>
    Private Sub FamilyChart_refresh() Handles _familyChart.Refresh
        _familyChart.ShowFamilyChart(meDocId)
        _familyChart.EnableAll()
    End Sub


#End Region

#Region "Document Link"

    Private Sub picDocLink_Click(sender As System.Object, e As EventArgs) Handles picDocLink.Click
        ShowDocLinks(meDocId)
    End Sub

    Private Sub itmGooglePAFinder_click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Opens the related-documents page for the first EP or US member in the family's
        ' enumeration order, then stops. The message appears only when no member has either
        ' country code.
        For Each sipPM In meFamily.Values
            If sipPM.CC = "EP" Or sipPM.CC = "US" Then
                System.Diagnostics.Process.Start("http://nullrefer.com/?https://www.google.com/patents/related/" & sipPM.CC & sipPM.DocNo.ToString & sipPM.KD)
                Return
            End If
        Next
        MsgBox("No supported document (EP or US) in family!")
    End Sub


    ''' <summary>
    ''' The browser is shown before ShowLinks is called. The Long id is narrowed with CInt, which
    ''' throws OverflowException above Int32.MaxValue.
    ''' </summary>
    Private Sub ShowDocLinks(ByVal docId As Long)
        Glob.DocLinkBrowser.Show()
        Glob.DocLinkBrowser.ShowLinks(CInt(docId))

    End Sub

    ''' <summary>
    ''' The full icon marks a document that has links, and the light icon marks one without.
    ''' </summary>
    Private Sub SetHasLink(ByVal val As SetHasLinkVal)
        If val.HasLink Then
            Me.picDocLink.Image = My.Resources.File_20
        Else
            Me.picDocLink.Image = My.Resources.File_Light_20
        End If

    End Sub

#End Region

#Region "Doc Comment"

    ''' <summary>
    ''' The flag is set before the thread starts, so later calls never start a second load, even
    ''' when the first load fails.
    ''' </summary>
    Private Sub LoadDocCmtStat()
        If Not meDocCmtStatLoaded Then
            meDocCmtStatLoaded = True
            Dim thLoadDocCmtStat As New System.Threading.Thread(AddressOf THREAD_LoadDocCmtStat)
            thLoadDocCmtStat.Name = "LoadDocCmtStat"
            thLoadDocCmtStat.Start()
        End If
    End Sub

    Private Sub THREAD_LoadDocCmtStat()
        Try
            ' The status list is kept in meStatList, and the buttons are then built on the UI
            ' thread through the bottom bar's Invoke.
            Me.meStatList = ServerDocComment.GetCmtStatusList(Glob.User.Id)
            Me.pnlBottomBar.Invoke(Sub()
                                       INVOKE_AddDocCmtStatButtons(meStatList)
                                   End Sub)
        Catch ex As Exception
            Diagnostics.ErrorReporting.ReportError(ex)
        End Try

    End Sub

    Private Sub INVOKE_AddDocCmtStatButtons(ByVal statLst As DocCmtStatusList)
        ' Statuses are sorted as integers on their "Value" attribute and walked with First and
        ' Next until Nothing is returned. Only statuses whose Pms is greater than 1 get a button.
        Dim sl As New IxsaLix.Collections.SortedList(statLst.Values, "Value", IxsaLix.Collections.SortedList.AttributeType.eInt)
        Dim s As DocCmtStatus = CType(sl.First, DocCmtStatus)
        While s IsNot Nothing
            If s.Pms > 1 Then
                Me.pnlDocCmtButtons.Controls.Add(CreateDocCmtStatButton(s))
            End If
            s = CType(sl.Next, DocCmtStatus)
        End While

    End Sub

    ''' <summary>
    ''' The button Name carries the status Id, and every button shares the one Click handler.
    ''' </summary>
    Private Function CreateDocCmtStatButton(ByVal stat As DocCmtStatus) As LngSelect.LocalisedControls.SipToolStripButtonControl
        Dim btn As New LngSelect.LocalisedControls.SipToolStripButtonControl
        btn.UseFixedBackColor = True
        btn.BackColor = Color.White
        btn.Name = stat.Id.ToString
        btn.Size = New Size(22, 22)
        btn.Image = stat.Icon
        btn.ToolTip = stat.Text
        btn.Margin = New Padding(0)
        btn.ButtonStyle = SipSimpleButton.SipSimpleButtonStyle.eToolbar
        AddHandler btn.Click, AddressOf btnDocCmtStat_Click
        Return btn
    End Function

    Private Sub SetDocCmtBtnChecked(ByVal isChecked As Boolean)
        For Each ctrl As Control In Me.pnlDocCmtButtons.Controls
            If TypeOf (ctrl) Is SipSimpleButton Then
                CType(ctrl, SipSimpleButton).Checked = isChecked
            End If
        Next
    End Sub

    ''' <summary>
    ''' The status buttons act like radio buttons: all are cleared, only the clicked one is checked,
    ''' and the comment is marked as changed.
    ''' </summary>
    Private Sub btnDocCmtStat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SetDocCmtBtnChecked(False)
        sender.Checked = True
        SetDocCmtAddFldChange(True, True)
    End Sub

    ''' <summary>
    ''' The panel, its splitter and the arrow image all follow the button's checked state.
    ''' </summary>
    Private Sub btnShowDocCmt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowDocCmt.Click
        Me.pnlDocCmt.Visible = CBool(CType(Me.btnShowDocCmt, SipSimpleButton).Checked)
        Me.splitDocCmt.Visible = CBool(CType(Me.btnShowDocCmt, SipSimpleButton).Checked)
        If (CType(Me.btnShowDocCmt, SipSimpleButton).Checked) Then
            CType(Me.btnShowDocCmt, SipSimpleButton).Image = My.Resources.ArrowDown
        Else
            CType(Me.btnShowDocCmt, SipSimpleButton).Image = My.Resources.ArrowUp
        End If
        ' Moving the splitter to child index 0 puts it at the front of the panel's z-order, which
        ' changes the order in which docking is laid out.
        Me.splitMain.Panel1.Controls.SetChildIndex(Me.splitDocCmt, 0)
    End Sub

    Private Sub txtDocCmt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDocCmt.TextChanged
        SetDocCmtAddFldChange(True, True)
    End Sub

    ''' <summary>
    ''' Save and Cancel follow the most recent call, while the comment and additional field flags
    ''' are tracked separately. isDocCmt chooses which flag is set.
    ''' </summary>
    Private Sub SetDocCmtAddFldChange(ByVal isChanged As Boolean, ByVal isDocCmt As Boolean)
        Me.btnCnclDocCmt.Enabled = isChanged
        Me.btnSaveDocCmt.Enabled = isChanged
        If isDocCmt Then
            meDocCmtChanged = isChanged
        Else
            meAddFldChanged = isChanged
        End If
    End Sub

    ''' <summary>
    ''' Clears the text, the field values and the status selection, then resets both flags, which
    ''' also disables Save and Cancel.
    ''' </summary>
    Private Sub btnCnclDocCmt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCnclDocCmt.Click
        Me.txtDocCmt.TextBox.Clear()
        Me.tabAddFld.Clear()
        SetDocCmtBtnChecked(False)
        SetDocCmtAddFldChange(False, True)
        SetDocCmtAddFldChange(False, False)
    End Sub

    ''' <summary>
    ''' Saves only the parts whose flags are set. Saving the additional fields also refreshes the
    ''' family table with True.
    ''' </summary>
    Private Sub btnSaveDocCmt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveDocCmt.Click
        If meDocCmtChanged Then
            SaveDocCmt(True)
        End If
        If meAddFldChanged Then
            Me.tabAddFld.Save(meDocId, meMemId, Glob.User.Id, Nothing)
            UpdateFamilyTable(True)
        End If

    End Sub

#End Region


End Class
