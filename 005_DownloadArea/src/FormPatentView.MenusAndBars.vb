' Builds and maintains the patent view's menus, toolbars and splitter layout, and relays user
' actions from them as search events, option changes or patent switches. Splitter positions and
' column visibility persist as options: splitter moves write them back, and column-visibility
' changes update a server option list that is then uploaded on a background thread. Background
' threads fetch additional fields and comment status and marshal results to the UI thread through
' Invoke. The family chart and citation tree are created on first use, and their events switch
' this view to another patent. The bottom bar is built once and can then be rebuilt from the
' active task's statuses.
Imports System.ServiceModel
Imports System.Threading
Imports System.ServiceModel.Description
Imports ChartCreator
Imports InavBasics
Imports VelneZa
Imports VelneZa.Tasks
Imports VelneZa.User
Imports IPCSelect
Imports InavOptionsUi
Imports SipTextSearch
Imports DocumentLinkBrowser
Imports TextFormatting
Imports FamilyView
Imports SIPFamilyChart
Imports SIPCitationTree
Imports System.ComponentModel


Partial Public Class FormPatentView
    Inherits RentaRia.InavBaseForm




#Region "Toolbar"


    ''' <summary>
    ''' Depth-first search through nested controls. The found control is returned through foundCtrl.
    ''' A control with children is only searched into, and its own name is never compared, so only
    ''' leaf controls can match. Returns False when nothing matches, and foundCtrl is then left
    ''' unchanged.
    ''' </summary>
    Private Function FindControlByName(ByVal name As String, ByVal container As Control, _
                                       ByRef foundCtrl As Control) As Boolean

        For Each ctrl As Control In container.Controls
            If ctrl.Name = "tableLayoutFiledPub" Then
                Dim cnt As Integer = CType(ctrl, TableLayoutPanel).Controls.Count
            End If

            If ctrl.Controls.Count > 0 Then
                If Not FindControlByName(name, ctrl, foundCtrl) Then
                    Continue For
                End If
                Return True
            End If

            If ctrl.Name = name Then
                foundCtrl = ctrl
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Queues the delegate on the UI thread without waiting and returns the IAsyncResult from
    ''' BeginInvoke. Returns Nothing when the window handle does not exist yet, in which case the
    ''' delegate is never run.
    ''' </summary>
    Public Function DoInvoke(ByVal method As [Delegate]) As Object
        Try
            If IsHandleCreated Then
                Return BeginInvoke(method)
            End If
        Catch ex As Exception
            MsgBox("Error in function DoInvoke: " & ex.Message, MsgBoxStyle.Critical)
        End Try

        Return Nothing
    End Function

#End Region

#Region "Load + Create"

#Region "Split Settings"
    ''' <summary>
    ''' Stored values are distances from the right and bottom edges, so the split keeps its size
    ''' from those edges when the form is resized. Example: width 1000 and stored 300 gives
    ''' SplitterDistance 700. Stored values of 30 or less are ignored.
    ''' </summary>
    Private Sub LoadSplitSettings()
        ' Setting SplitterDistance raises SplitterMoved, which would otherwise save half-restored
        ' values back while loading.
        _noSplitSave = True
        Try
            Dim rightSplit As Integer = INavOptions.SimpleInterface.Default.OptionInt("PatentViewSplitW")
            Dim topSplit As Integer = INavOptions.SimpleInterface.Default.OptionInt("PatentViewSplitH")
            If rightSplit > 30 Then
                splitMain.SplitterDistance = Width - rightSplit
            End If
            If topSplit > 30 Then
                splitRight.SplitterDistance = Height - topSplit
            End If

        Catch ex As Exception
            MsgBox("Error in function LoadSplitSettings: " & ex.Message, MsgBoxStyle.Critical)
        End Try

        ' Reset outside the Try, so saving resumes even if restoring failed.
        _noSplitSave = False

    End Sub

    Private Sub SaveSplitSettings()
        If _noSplitSave Then
            Exit Sub
        End If

        ' Inverse of LoadSplitSettings. Example: width 1200 and SplitterDistance 850 stores 350.
        ' Results of 30 or less are not written, so the previous value stays.
        Dim rightSplit As Integer = Width - splitMain.SplitterDistance
        If rightSplit > 30 Then
            INavOptions.SimpleInterface.Default.OptionInt("PatentViewSplitW") = rightSplit
        End If

        Dim topSplit As Integer = Height - splitRight.SplitterDistance
        If topSplit > 30 Then
            INavOptions.SimpleInterface.Default.OptionInt("PatentViewSplitH") = topSplit
        End If
    End Sub

    Private Sub splitMain_SplitterMoved(sender As Object, e As SplitterEventArgs) _
        Handles splitMain.SplitterMoved


        Try
            SaveSplitSettings()
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
        End Try
    End Sub

    Private Sub splitRight_SplitterMoved(sender As Object, e As SplitterEventArgs) _
        Handles splitRight.SplitterMoved


        Try
            SaveSplitSettings()
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
        End Try
    End Sub
#End Region

#Region "Search buttons"
    ''' <summary>
    ''' Runs synchronously on the UI thread through Invoke, so it can be called from worker threads
    ''' but blocks the caller until the button is updated.
    ''' </summary>
    Private Sub SetSearchButtonEnabled(ByVal isEnabled As Boolean, ctrl As Button)
        Invoke(New MethodInvoker(Sub() INVOKE_SetSearchButtonEnabled(isEnabled, ctrl)))
    End Sub
    Private Sub INVOKE_SetSearchButtonEnabled(ByVal isEnabled As Boolean, ctrl As Button)

        Try

            ' Users at Basic level or lower never see the button. For everyone else, the image is
            ' shown only while the button is enabled.
            If Not User.Login.ActiveUser.License.IsHigher(VelneZa.User.License.LicenseType.Basic) Then
                ctrl.Visible = False
            Else
                ctrl.Enabled = isEnabled
                If isEnabled Then
                    ctrl.Image = My.Resources.Plus_Loupe
                Else
                    ctrl.Image = Nothing
                End If
                ctrl.Refresh()
            End If


        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
        End Try
    End Sub

    Private Sub btnAppToSearch_Click(sender As Object, e As EventArgs) Handles btnAppToSearch.Click

        Try
            RaiseEvent SearchButtonClick(ButtonClickType.SearchAPP, GetDictFromList(lstApplicant))
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
        End Try
    End Sub

    Private Sub btnInvToSearch_Click(sender As Object, e As EventArgs) Handles btnInvToSearch.Click

        Try
            RaiseEvent SearchButtonClick(ButtonClickType.SearchINV, GetDictFromList(lstInventor))
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Merges IPC and CPC entries into one dictionary. When an IPC and a CPC entry share a key, the
    ''' IPC entry is kept. Keys that do not fit in Int32 make Convert.ToInt32 throw, and that error
    ''' is shown in the message box.
    ''' </summary>
    Private Sub btnIPCToSearch_Click(sender As Object, e As EventArgs) Handles btnIPCToSearch.Click
        Try
            Dim res As New Dictionary(Of Integer, String)

            For Each ipc In lstIpc.Items
                Dim x As KeyValuePair(Of Long, String) = ipc
                If Not res.ContainsKey(Convert.ToInt32(x.Key)) Then
                    res.Add(Convert.ToInt32(x.Key), x.Value)
                End If
            Next

            For Each cpc In lstCpc.Items
                Dim x As KeyValuePair(Of Long, String) = cpc
                If Not res.ContainsKey(Convert.ToInt32(x.Key)) Then
                    res.Add(Convert.ToInt32(x.Key), x.Value)
                End If
            Next

            RaiseEvent SearchButtonClick(ButtonClickType.SearchIPC, res)
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Converts a combo box of KeyValuePair(Of Long, String) items into an Int32-keyed dictionary,
    ''' keeping the first value for each duplicate key. An empty combo box makes reading item 0
    ''' throw, and the calling click handlers catch and show that error.
    ''' </summary>
    Private Function GetDictFromList(ByVal cbo As ComboBox) As Dictionary(Of Integer, String)
        Dim res As New Dictionary(Of Integer, String)
        Dim dftEntry As KeyValuePair(Of Long, String) = cbo.Items(0)
        For Each fld In cbo.Items
            Dim x As KeyValuePair(Of Long, String) = fld
            If Not res.ContainsKey(Convert.ToInt32(x.Key)) Then
                res.Add(Convert.ToInt32(x.Key), x.Value)
            End If
        Next

        Return res
    End Function
#End Region

    ''' <summary>
    ''' Creates every tool item, but only adds those the license allows: keywords need Premium;
    ''' family chart needs Professional or Premium; citation tree and clever search need Premium.
    ''' Handlers are attached to every item whether or not it was added to the menu.
    ''' </summary>
    Private Sub InitToolsMenu()

        Dim btnHL As ToolStripMenuItem = GetToolItem("itmHL", "Highlighting", btnHLMenu.Image)
        Dim btnOriginal As ToolStripMenuItem = GetToolItem("itmPDF", "Original", picDownloadPdf.Image)
        Dim btnLegalStatus As ToolStripMenuItem = GetToolItem("itmLS", LngSelect.My.Resources.strings.legalStatus,
                                                              picLegStat.Image)
        Dim btnEmail As ToolStripMenuItem = GetToolItem("itmEMail", "E-Mail", My.Resources.E_Mail_16)
        Dim btnComment As ToolStripMenuItem = GetToolItem("itmDocCmt", LngSelect.My.Resources.strings.comment, btnDocComment.Image)
        Dim btnFamChart As ToolStripMenuItem = GetToolItem("itmFamChart", LngSelect.My.Resources.strings.familyChart,
                                                           My.Resources.famChart)
        Dim btnCitTree As ToolStripMenuItem = GetToolItem("itmCitTree", LngSelect.My.Resources.strings.citationTree,
                                                                 My.Resources.citTree)
        Dim btnCleverSearch As ToolStripMenuItem = GetToolItem("itmCleverSearch", LngSelect.My.Resources.strings.cleverSearch,
                                                               My.Resources.sql_join)
        Dim btnKeywords As ToolStripMenuItem = GetToolItem("itmKeyWords", LngSelect.My.Resources.strings.wordStatistic, btnKeywordsMenu.Image)
        Dim btnDocLink As ToolStripMenuItem = GetToolItem("itmLinks", LngSelect.My.Resources.strings.documentLinks, My.Resources.File_20)

        ToolsToolStripMenuItem.Height = 22

        ToolsToolStripMenuItem.DropDownItems.Add(btnOriginal)
        ToolsToolStripMenuItem.DropDownItems.Add(btnLegalStatus)
        ToolsToolStripMenuItem.DropDownItems.Add(btnEmail)

        ToolsToolStripMenuItem.DropDownItems.Add(New ToolStripSeparator)
        ToolsToolStripMenuItem.DropDownItems.Add(btnHL)
        If User.Login.ActiveUser.License.IsPremium Then
            ToolsToolStripMenuItem.DropDownItems.Add(btnKeywords)
        End If


        ToolsToolStripMenuItem.DropDownItems.Add(New ToolStripSeparator)
        ToolsToolStripMenuItem.DropDownItems.Add(btnComment)
        ToolsToolStripMenuItem.DropDownItems.Add(btnDocLink)

        If User.Login.ActiveUser.License.IsProfessional Or User.Login.ActiveUser.License.IsPremium Then
            ToolsToolStripMenuItem.DropDownItems.Add(New ToolStripSeparator)
            ToolsToolStripMenuItem.DropDownItems.Add(btnFamChart)
            If User.Login.ActiveUser.License.IsPremium Then
                ToolsToolStripMenuItem.DropDownItems.Add(btnCitTree)
                ToolsToolStripMenuItem.DropDownItems.Add(btnCleverSearch)
            End If
        End If

        AddHandler btnHL.Click, AddressOf btnHLMenu_Click
        AddHandler btnOriginal.Click, AddressOf picDownloadPDF_Click

        AddHandler btnLegalStatus.Click, AddressOf picLegStat_Click
        AddHandler btnEmail.Click, AddressOf itmEMail_Click
        AddHandler btnComment.Click, AddressOf btnDocComment_Click

        AddHandler btnKeywords.Click, AddressOf btnKeywordsMenu_Click

        AddHandler btnFamChart.Click, AddressOf btnFamilyChart_Click
        AddHandler btnCitTree.Click, AddressOf itmCitTree_Click
        AddHandler btnCleverSearch.Click, AddressOf itmCleverSearch_Click
        AddHandler btnDocLink.Click, AddressOf picDocLink_Click

        _Tooltip1.SetToolTip(picDownloadPdf, "PDF-Download")
        _Tooltip1.SetToolTip(picDocLink, "Document Link")
    End Sub

    Private Sub InitAddFldColumns(ByVal addFld As AdditionalFieldList)
        tabAddFld.InitAsSplit(addFld)
        tabAddFld.LoadAddFieldValues(meDocId)
    End Sub

    Private Sub InitAddFields()
        ' The field list is fetched off the UI thread, so the form stays responsive while it
        ' loads.
        Dim initThread As New Thread(Sub() THREAD_InitAddFields()) With {.Name = "InitAddFields"}
        initThread.Start()
    End Sub

    Private Sub THREAD_InitAddFields()
        Try
            Dim addFld = InAdditionalField.GetFieldList()
            ' Invoke is synchronous, so the View menu is filled before the additional-field
            ' columns are set up with the same list.
            Invoke(New MethodInvoker(Sub() INVOKE_AddViewMenu_AddFldOptions(addFld)))
            Invoke(New MethodInvoker(Sub() InitAddFldColumns(addFld)))
        Catch ex As Exception
            MsgBox("Error in THREAD_InitAddFields: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Item names are numeric column keys. These names let GetToolItem preset the check mark, and
    ''' ViewToolStripMenuItem_CheckClicked converts the name back into the key.
    ''' </summary>
    Private Sub INVOKE_AddViewMenu_AddFldOptions(ByVal addFld As AdditionalFieldList)

        Try
            ViewToolStripMenuItem.DropDownItems.Add(GetToolItem(20.ToString, "Legal Status"))
            ViewToolStripMenuItem.DropDownItems.Add(GetToolItem(30.ToString, "PDF"))
            ViewToolStripMenuItem.DropDownItems.Add(GetToolItem(25.ToString, "Link"))
            ViewToolStripMenuItem.DropDownItems.Add(GetToolItem(35.ToString, LngSelect.My.Resources.strings.applicationNumber))
            ViewToolStripMenuItem.DropDownItems.Add(GetToolItem(40.ToString, LngSelect.My.Resources.strings.published))
            ViewToolStripMenuItem.DropDownItems.Add(GetToolItem(50.ToString, LngSelect.My.Resources.strings.filed))

            ' With the additional-fields feature on, each field gets a View menu entry keyed by
            ' its Id. With the feature off, each field is written as hidden (value 0) in the
            ' visibility list; this change is not uploaded here.
            If INavOptions.ExtendedInterface.AllowAddFieldsFeature Then
                meFullTextHandler.SetAddFldList(addFld)
                ViewToolStripMenuItem.DropDownItems.Add(New ToolStripSeparator)
                For Each fld In addFld.Values
                    ViewToolStripMenuItem.DropDownItems.Add(GetToolItem(fld.Id.ToString(), fld.Name))
                Next
            Else
                Dim vcv As New ServerOptionList(Glob1.ServerOptions, "PatViewColVisibleList")
                For Each fld In addFld.Values
                    vcv.AddOption(fld.Id, 0)
                Next
            End If
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
        End Try
    End Sub


    Private Function GetToolItem(ByVal inName As String, ByVal inText As String) As ToolStripMenuItem
        Return GetToolItem(inName, inText, Nothing)
    End Function


    ''' <summary>
    ''' A numeric name is treated as a column key and its check state is taken from ColumnVisible.
    ''' Example: name "40" is checked unless the option list holds key 40 with a value of 0 or less.
    ''' </summary>
    Private Function GetToolItem(ByVal inName As String, ByVal inText As String, ByVal inImg As Image) _
        As ToolStripMenuItem
        Dim res As New ToolStripMenuItem

        res.Name = inName
        res.Text = inText
        res.ImageScaling = ToolStripItemImageScaling.None

        If IsNumeric(inName) Then
            res.Checked = ColumnVisible(Convert.ToInt32(inName))
        End If


        If inImg IsNot Nothing Then
            res.Image = inImg
        End If
        Return res
    End Function

    ''' <summary>
    ''' Columns with no stored option count as visible. If the key appears more than once, the last
    ''' entry wins. Example: entries (40,1) then (40,0) give False.
    ''' </summary>
    Public Function ColumnVisible(ByVal colKey As Integer) As Boolean
        Dim opts = New ServerOptionList(Glob1.ServerOptions, "PatViewColVisibleList").GetOptionList()
        Dim res As Boolean = True
        For Each opt In opts
            If opt.Val1 = colKey Then
                res = opt.Val2 > 0
            End If
        Next

        Return res
    End Function

    ''' <summary>
    ''' Each call starts a new thread. The lock in TH_UploadServerOptions makes concurrent uploads
    ''' run one after another instead of overlapping.
    ''' </summary>
    Private Sub UploadServerOptions()
        Dim th As New Thread(AddressOf TH_UploadServerOptions)
        th.Start()
    End Sub

    Private Sub TH_UploadServerOptions()
        Try
            SyncLock meUpldOptLockObj
                Glob1.ServerOptions.Upload()
            End SyncLock
        Catch ex As Exception
            MsgBox("Error in TH_UploadServerOptions: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Every item in the View drop-down must have a numeric name, because Convert.ToInt32 turns the
    ''' name into the column key.
    ''' </summary>
    Private Sub ViewToolStripMenuItem_CheckClicked(ByVal senderObj As Object, ByVal e As ToolStripItemClickedEventArgs) _
        Handles ViewToolStripMenuItem.DropDownItemClicked
        Try

            Dim tsi As ToolStripMenuItem = CType(e.ClickedItem, ToolStripMenuItem)

            ' The new state is computed before the option is written, and the check mark is only
            ' flipped after the family table has been rebuilt and the upload started. If any step
            ' throws, the menu keeps showing the old state.
            Dim newCheck = Not tsi.Checked

            Dim vcv As New ServerOptionList(Glob1.ServerOptions, "PatViewColVisibleList")
            Dim colKey As Integer = Convert.ToInt32(tsi.Name)
            Dim colCVal As Integer = 0
            If newCheck Then colCVal = 1

            vcv.AddOption(colKey, colCVal)

            ' The family table is rebuilt after the option is written, so it picks up the new
            ' visibility.
            UpdateFamilyTable(False)

            UploadServerOptions()

            tsi.Checked = newCheck

        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
        End Try

    End Sub
#End Region


    Private Sub btnFamilyChart_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Created on first click and reused afterwards. Assigning the WithEvents field
            ' connects the PatentChanged and Refresh handlers below.
            If _familyChart Is Nothing Then
                _familyChart = New FamilyChart_Itf(User.Login.ActiveUser)
            End If
            _familyChart.ShowFamilyChart(meDocId)

        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
        End Try
    End Sub

    Private Sub itmCitTree_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If citTree Is Nothing Then
                citTree = New CitationTree_Itf
            End If
            ' The citation tree is keyed by the member id, while the family chart uses the
            ' document id.
            citTree.setCitationTree(meMemId)
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
        End Try
    End Sub

#Region "FamilyChart / CitationTree Events"

    Private Sub FamilyChart_patChange(ByVal docId As Integer) Handles _familyChart.PatentChanged
        Try
            ' A docId of 0 switches nothing, but the form is still shown and focused.
            If docId <> 0 Then
                meDocId = docId
                ' The counter is incremented before the switch request, and the new value is sent
                ' with that request.
                Glob1.ViewHandlerID += 1
                HostLoadingCircle.Visible = False
                Glob1.ViewHandler.SwitchPatent(docId, meMemId, Glob1.ViewHandlerID)
            End If

            If Not Visible Then
                Show()
            End If
            Focus()

        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
        End Try
    End Sub

    Private Sub CitationTree_patChange(ByVal docid As Integer, ByVal memid As Integer, ByVal cc As String, _
                                     ByVal docno As String, ByVal kd As String, ByVal status As Integer) _
        Handles citTree.patChange
        Try

            If Not Visible Then
                Show()
            End If

            ' Unlike the family chart, which calls SwitchPatent directly, the citation tree routes
            ' the change through Glob1.UpdateView with a full patent member built from the event
            ' arguments.
            Dim param As New ViewParameter
            param.Patent = New SipPatentMember(memid, docid, cc, docno, kd)
            Glob1.UpdateView(param)


            Focus()

        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Redraws the chart for the document currently shown in this view and re-enables the chart's
    ''' controls.
    ''' </summary>
    Private Sub FamilyChart_refresh() Handles _familyChart.Refresh
        _familyChart.ShowFamilyChart(meDocId)
        _familyChart.EnableAll()
    End Sub
#End Region

#Region "Doc Link Icon"

    Private Sub picDocLink_Click(ByVal sender As Object, ByVal e As EventArgs) Handles picDocLink.Click
        ShowDocLinks(meDocId)
    End Sub

    Private Sub ShowDocLinks(ByVal docId As Integer)
        ' Uses one shared browser window from Glob1. It is shown first, then loaded with the links
        ' for the given document.
        Glob1.m_DocLinkBrowser.Show()
        Glob1.m_DocLinkBrowser.ShowLinks(docId)
    End Sub

    ''' <summary>
    ''' Uses the solid icon when the document has links and the light icon when it has none.
    ''' </summary>
    Private Sub SetHasLink(ByVal val As SetHasLinkVal)
        If val.HasLink Then
            picDocLink.Image = My.Resources.File_20
        Else
            picDocLink.Image = My.Resources.File_Light_20
        End If
    End Sub
#End Region

#Region "Bottom Bar"

#Region "ToolBar"
    ''' <summary>
    ''' Rebuilds the bottom bar only after InitBottomControls has run once, so an early call does
    ''' nothing.
    ''' </summary>
    Public Sub UpdateBottomControls()
        If meBottomBarInitDone Then
            InitBottomBar()
        End If
    End Sub

    Private Sub InitBottomControls()
        If Not meBottomBarInitDone Then
            InitBottomBar()
            meBottomBarInitDone = True
        End If
    End Sub

    Private Sub InitBottomBar()
        ' Removing the button first and re-adding it only in Regular start mode keeps repeated
        ' rebuilds from adding it twice and places it after the other items.
        ToolStrip2.Items.Remove(btnReadNotRel)

        LoadDocCmtStat()

        InitTaskItemStatButtons()


        If User.Login.StartMode = User.InavStartType.Regular Then
            ToolStrip2.Items.Add(btnReadNotRel)
        End If
    End Sub

    Private Sub InitTaskItemStatButtons()


        btnWorkFlowHistory.Visible = False
        btnSep5.Visible = False

        ' The controls are copied into a list first, because disposing a control removes it from
        ' pnlTaskItemCtrls.Controls while the loop runs.
        For Each c As Control In pnlTaskItemCtrls.Controls.Cast(Of Control)().ToList()
            c.Dispose()
        Next

        ' Without an active task, the panel stays empty and the workflow-history button stays
        ' hidden.
        If TaskManager.ActiveTask Is Nothing Then
            Exit Sub
        End If

        If User.Login.ActiveUser.IsProcessServiceActive AndAlso TaskManager.ActiveTask.Type = BaseTask.TaskType.Task Then
            btnWorkFlowHistory.Visible = True
            btnSep5.Visible = True
        End If

        ' Statuses are ordered by Value, and only those contained in the active task's status list
        ' get a separator and a toggle button.
        Dim TaskStats =
            TaskStatusManager.GetTaskStatus().Values.OrderBy(Function(s) s.Value).ToList()
        For Each s In TaskStats
            If TaskManager.ActiveTask.Status.Contains(s.ID) Then
                pnlTaskItemCtrls.Controls.Add(CreateSepPnl())
                pnlTaskItemCtrls.Controls.Add(CreateTaskItemStatButton(s))
            End If
        Next
    End Sub

    Private Function CreateSepPnl() As Panel
        Return New Panel With {.Dock = DockStyle.Right, .Width = 5}
    End Function

    Private Function CreateTaskItemStatButton(ByVal s As VelneZa.Tasks.TaskStat) As TaskItemStatButton
        ' Takes btnDown's font so the status buttons match the other bottom-bar text.
        Dim fnt = btnDown.Font
        Dim ctrl As New TaskItemStatButton(s, fnt)
        AddHandler ctrl.CheckedChanged, AddressOf btnTaskItemStatus_CheckedChanged
        Return ctrl
    End Function


#End Region

    Private Sub LoadDocCmtStat()
        ' Comment status is loaded on a named background thread, so building the bottom bar does
        ' not wait for it.
        Dim loader As New Thread(AddressOf THREAD_LoadDocCmtStat) With {.Name = "LoadDocCmtStat"}
        loader.Start()
    End Sub

#End Region

End Class
