' A search block for choosing classification entries, either picked in a selection dialog, dragged
' in from another block, or typed into a text box. The selectedItems dictionary, keyed by item Id,
' is the one store both views are rebuilt from: ReloadList redraws the grid and SetIPCTextFromList
' rewrites the text. User edits go the other way, parsed back into the dictionary, with names that
' are not yet selected looked up on a background thread that is cancelled by bumping m_resolveId.
' The four type checkboxes filter which item types reach the search, and professional or premium
' licences add F-Terms and IPC7 tabs of free text. The state is written to XML by MakeGlobXML,
' read back by OpenGlobal, and turned into a search object by GetSearch.
Imports SearchArea.Common
Imports System.Xml
Imports IxsaLix
Imports Common.Controls
Imports Common.Diagnostics
Imports LngSelect

Public Class SBIPC
    Inherits BaseSearchBlock

#Region "Constructor"
    Public Sub New()
        MyBase.New(False)
        ' Both optional tabs depend only on the licence. These assignments overwrite the True set
        ' by the field initializers, and every later step (tab creation, control placement, XML,
        ' validation, GetSearch) tests these two flags again rather than the tabs.
        FTERM_ENABLED = LicenceInfo.IsProfessional Or LicenceInfo.IsPremium
        IPC7_ENABLED = LicenceInfo.IsProfessional Or LicenceInfo.IsPremium
    End Sub

    Public Overrides Sub InitBlock()
        MyBase.InitBlock()
        ' Expanded and collapsed states show the same localised title.
        Me.meTitleExpand = LocalisationDb.GetLng(2392)
        Me.meTitleCollapsed = Me.meTitleExpand
        Me.Title = Me.meTitleExpand
        meHelpLinkKey = "G_Lnk_Help_SBIpc"
    End Sub
#End Region


#Region "Initialise"
    Protected Overloads Overrides Sub SetSize(ByVal inSmallHeight As Integer, ByVal inBigHeight As Integer)
        ' The big height is fixed at 185 whatever the caller passes, which fits the 155-high tab
        ' control placed 4 pixels down.
        MyBase.SetSize(inSmallHeight, 185)
    End Sub


    ''' <summary>
    ''' Set by IPCTab_TabSelect; True while the Text sub-tab of the class tab is the selected one.
    ''' </summary>
    Private isText As Boolean = False
    ''' <summary>
    ''' Raised while SetIPCTextFromList writes the box, so ipcText_TextChanged ignores that rewrite
    ''' instead of parsing it again and restarting the resolve.
    ''' </summary>
    Private noTextChange As Boolean = False
    ''' <summary>
    ''' Localised prefix followed by ": ", to which ReloadList and AfterClassResolved append the
    ''' number of selected items.
    ''' </summary>
    Private countTextDeEn As String = ""
    Private FTERM_ENABLED As Boolean = True
    Private IPC7_ENABLED As Boolean = True

    Protected Overrides Sub CreateControls()
        ' The grid, the smart text box and the inner tab control start with the same size and
        ' position. Later steps dock the first two into pages of the inner tab control, and
        ' AddControls places that control on the IPC page.
        Me.btnSelectTree = DirectCast(Me.MakeCtrl(New SipSimpleButton(), "btnSelect", New System.Drawing.Size(145, 20), New System.Drawing.Point(7, 4), 47), Common.Controls.SipSimpleButton)
        Me.ipcList = DirectCast(Me.MakeCtrl(New SipExtendedView(), "lstRes", New System.Drawing.Size(450, 125), New System.Drawing.Point(155, 4), 0), Common.Controls.SipExtendedView)
        Me.ipcText = DirectCast(Me.MakeCtrl(New SmartIpcBox(), "txtIpc", New System.Drawing.Size(450, 125), New System.Drawing.Point(155, 4), 0), SmartIpcBox)
        Me.tabMain = DirectCast(Me.MakeCtrl(New System.Windows.Forms.TabControl(), "tabMain", New System.Drawing.Size(450, 155), New System.Drawing.Point(7, 4), 0), System.Windows.Forms.TabControl)
        Me.ipcTab = DirectCast(Me.MakeCtrl(New System.Windows.Forms.TabControl(), "tabIpc", New System.Drawing.Size(450, 125), New System.Drawing.Point(155, 4), 0), System.Windows.Forms.TabControl)
        Me.txtFterms = DirectCast(Me.MakeCtrl(New System.Windows.Forms.TextBox(), "txtFterms", New System.Drawing.Size(436, 125), New System.Drawing.Point(4, 4), 0), System.Windows.Forms.TextBox)
        Me.txtIPC7 = DirectCast(Me.MakeCtrl(New System.Windows.Forms.TextBox(), "txtIPC7", New System.Drawing.Size(436, 125), New System.Drawing.Point(4, 4), 0), System.Windows.Forms.TextBox)
        Me.chkSmart = DirectCast(Me.MakeCtrl(New System.Windows.Forms.CheckBox(), "chkSmart", New System.Drawing.Size(95, 20), New System.Drawing.Point(7, 27), 1751), System.Windows.Forms.CheckBox)
        Me.chkIPC = DirectCast(Me.MakeCtrl(New System.Windows.Forms.CheckBox(), "chkIPC", New System.Drawing.Size(70, 20), New System.Drawing.Point(7, 47), "IPC"), System.Windows.Forms.CheckBox)
        Me.chkCPC = DirectCast(Me.MakeCtrl(New System.Windows.Forms.CheckBox(), "chkCPC", New System.Drawing.Size(70, 20), New System.Drawing.Point(7, 67), "CPC"), System.Windows.Forms.CheckBox)
        Me.chkECLA = DirectCast(Me.MakeCtrl(New System.Windows.Forms.CheckBox(), "chkECLA", New System.Drawing.Size(70, 20), New System.Drawing.Point(7, 87), "ECLA"), System.Windows.Forms.CheckBox)
        Me.chkICO = DirectCast(Me.MakeCtrl(New System.Windows.Forms.CheckBox(), "chkICO", New System.Drawing.Size(70, 20), New System.Drawing.Point(7, 107), "ICO"), System.Windows.Forms.CheckBox)
        Me.chkEnableOffer = DirectCast(Me.MakeCtrl(New System.Windows.Forms.CheckBox(), "chkEnableOffer", New System.Drawing.Size(180, 20), New System.Drawing.Point(280, 3), 2519), System.Windows.Forms.CheckBox)

        Me.lblCount = DirectCast(Me.MakeCtrl(New System.Windows.Forms.Label(), "lstCount", New System.Drawing.Size(50, 12), New System.Drawing.Point(75, 110), 0), System.Windows.Forms.Label)
        lblCount.Text = "0"
        lblCount.TextAlign = ContentAlignment.BottomRight
        lblCount.AutoSize = True
        lblCount.Visible = False
        countTextDeEn = LocalisationDb.GetLng(1050) + ": "

        ' Defaults before any saved search is opened: IPC entries and smart selection are on.
        Me.chkIPC.Checked = True
        Me.chkSmart.Checked = True

        ' The offer setting is a persisted option under "ipcMakeOffer". It is read here and
        ' written back by chkEnableOffer_CheckedChanged, so the choice carries over to new blocks.
        Me.chkEnableOffer.Checked = INavOptions.SimpleInterface.Default.OptionBool("ipcMakeOffer")

        ipcText.EnableOffer = INavOptions.SimpleInterface.Default.OptionBool("ipcMakeOffer")

        ' Hidden at first; IPCTab_TabSelect shows it only while the Text sub-tab is active.
        chkEnableOffer.Visible = False
        ipcText.BorderStyle = BorderStyle.None
        Me.ipcList.Dock = DockStyle.Fill
        ipcText.Dock = DockStyle.Fill

        ' TabPages.Add(key, text) uses the key as the page Name. The *TabSelected properties
        ' compare against these names, and AddControls looks pages up by them, so AddControls must
        ' run after this method.
        tabMain.TabPages.Add("tabIPC", "IPC")
        If FTERM_ENABLED Then
            tabMain.TabPages.Add("tabFTerms", "F-Terms")
        End If
        If IPC7_ENABLED Then
            tabMain.TabPages.Add("tabIPC7", "IPC7")
        End If

        ipcTab.TabPages.Add("tabList", "List")
        ipcTab.TabPages.Add("tabText", "Text")

        ipcTab.TabPages("tabList").Controls.Add(ipcList)
        ipcTab.TabPages("tabText").Controls.Add(ipcText)

        ' Columns.Add returns the new column's index, so this sizes the single column to the
        ' grid's width.
        ipcList.Columns(ipcList.Columns.Add("ipcCol", "IPC")).Width = ipcList.Width
        ipcList.ColumnHeadersVisible = False

        ipcList.AllowUserToDeleteRows = False
        ipcList.ScrollBars = ScrollBars.Vertical
        ipcList.RowHeight = 15

        ipcList.ResizeColumn = 0

        ipcList.AllowDrop = True

        txtFterms.Multiline = True
        txtFterms.ShortcutsEnabled = True
        txtFterms.WordWrap = True
        txtFterms.ScrollBars = ScrollBars.Vertical

        txtIPC7.Multiline = True
        txtIPC7.ShortcutsEnabled = True
        txtIPC7.WordWrap = True
        txtIPC7.ScrollBars = ScrollBars.Vertical


        ' A standard licence hides the four type boxes, so their defaults (IPC checked) stay in
        ' force for that user. This check only happens when a user is set.
        If MeGlob.Glob.User IsNot Nothing Then
            If LicenceInfo.IsStandard = True Then
                chkIPC.Visible = False
                chkICO.Visible = False
                chkECLA.Visible = False
                chkCPC.Visible = False
            End If
        End If

        ' These handlers let entries be dragged between blocks: the source packs its items, and
        ' the target adds them and tells the source to drop them.
        AddHandler ipcList.PreDragDrop, AddressOf List_PreDragDrop
        AddHandler ipcList.DragEnter, AddressOf List_DragEnter
        AddHandler ipcList.DragDrop, AddressOf List_DragDrop
        AddHandler ipcList.KeyDown, AddressOf List_KeyDown

        ' The block opens on the Text sub-tab. IPCTab_TabSelect is called directly so the offer
        ' checkbox state matches that tab without relying on the Selected event.
        Me.ipcTab.SelectTab(Me.ipcTab.TabPages("tabText"))
        Me.IPCTab_TabSelect(True)
    End Sub

    ''' <summary>
    ''' False when no page is selected; otherwise it compares the page Name set at creation.
    ''' </summary>
    Private ReadOnly Property IPCTabSelected() As Boolean
        Get
            If tabMain.SelectedTab Is Nothing Then Return False
            Return tabMain.SelectedTab.Name.Equals("tabIPC")
        End Get
    End Property

    Private ReadOnly Property FTermTabSelected() As Boolean
        Get
            If tabMain.SelectedTab Is Nothing Then Return False
            Return tabMain.SelectedTab.Name.Equals("tabFTerms")
        End Get
    End Property

    Private ReadOnly Property IPC7TabSelected() As Boolean
        Get
            If tabMain.SelectedTab Is Nothing Then Return False
            Return tabMain.SelectedTab.Name.Equals("tabIPC7")
        End Get
    End Property


    ''' <summary>
    ''' The payload is every selected item, not only the highlighted rows, stored under "ipclist".
    ''' It goes with the source block under "sbipc" so the drop target can remove them from it. data
    ''' is ByRef, so a new DataObject created here reaches the caller.
    ''' </summary>
    Public Sub List_PreDragDrop(ByRef data As Object, ByRef allowedEffects As DragDropEffects, ByVal control As Boolean, ByVal shift As Boolean, ByVal alt As Boolean)
        If data Is Nothing Then data = New DataObject
        data.SetData("ipclist", selectedItems.Values.ToArray)
        data.SetData("sbipc", Me)
    End Sub


    Public Sub List_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        ' Only drags carrying the "ipclist" format get an effect; any other drag keeps the default
        ' effect and cannot be dropped.
        If (e.Data.GetDataPresent("ipclist")) Then e.Effect = DragDropEffects.All
    End Sub

    ''' <summary>
    ''' Items are merged by Id, so ones already present are skipped. Both views are then rebuilt.
    ''' When the source is a different SBIPC, the same Ids are removed from it, so the drop acts as
    ''' a move; dropping onto the block's own list only merges.
    ''' </summary>
    Public Sub List_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        If (e.Data.GetDataPresent("ipclist")) Then
            Dim lIpcItems As IPCSelect.IPCItem() = e.Data.GetData("ipclist")
            For Each ipcItm As IPCSelect.IPCItem In lIpcItems
                Me.AddSelectedItem(ipcItm)
            Next
            Me.ReloadList()
            Me.SetIPCTextFromList()
        End If
        If (e.Data.GetDataPresent("sbipc")) Then
            Dim lSb As SBIPC = e.Data.GetData("sbipc")
            ' Array.ConvertAll turns the dropped items into their Ids for RemIpcItems.
            If lSb IsNot Me Then lSb.RemIpcItems(Array.ConvertAll(Of IPCSelect.IPCItem, Integer)(DirectCast(e.Data.GetData("ipclist"), IPCSelect.IPCItem()), Function(x) x.Id))
        End If
    End Sub

    Private Sub chkEnableOffer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableOffer.CheckedChanged
        ipcText.EnableOffer = chkEnableOffer.Checked
        INavOptions.SimpleInterface.Default.OptionBool("ipcMakeOffer") = chkEnableOffer.Checked
    End Sub

    Protected Overrides Sub AddControls()
        ' The optional tab pages exist only when their flags were set in CreateControls, so the
        ' same flags guard these lookups.
        If FTERM_ENABLED Then tabMain.TabPages("tabFTerms").Controls.Add(txtFterms)
        If IPC7_ENABLED Then tabMain.TabPages("tabIPC7").Controls.Add(txtIPC7)
        tabMain.TabPages("tabIPC").Controls.Add(Me.btnSelectTree)
        tabMain.TabPages("tabIPC").Controls.Add(Me.chkIPC)
        tabMain.TabPages("tabIPC").Controls.Add(Me.chkECLA)
        tabMain.TabPages("tabIPC").Controls.Add(Me.chkICO)
        tabMain.TabPages("tabIPC").Controls.Add(Me.chkCPC)
        tabMain.TabPages("tabIPC").Controls.Add(Me.chkSmart)
        tabMain.TabPages("tabIPC").Controls.Add(Me.chkEnableOffer)
        tabMain.TabPages("tabIPC").Controls.Add(Me.ipcTab)
        tabMain.TabPages("tabIPC").Controls.Add(Me.lblCount)

        AddControl(Me.tabMain)
    End Sub

    Private WithEvents btnSelectTree As Common.Controls.SipSimpleButton
    Private WithEvents tabMain As System.Windows.Forms.TabControl
    Private WithEvents ipcTab As System.Windows.Forms.TabControl
    Private WithEvents ipcText As SmartIpcBox
    Private WithEvents chkEnableOffer As System.Windows.Forms.CheckBox
    Private WithEvents txtFterms As System.Windows.Forms.TextBox
    Private WithEvents txtIPC7 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Keyed by IPCItem.Id. ShowSelectDialog, ipcText_TextChanged and InitIPCList replace the whole
    ''' dictionary rather than filling it, so no reference to it should be kept across those calls.
    ''' </summary>
    Private selectedItems As New Dictionary(Of Integer, IPCSelect.IPCItem)
    Private ipcList As SipExtendedView
    Private WithEvents chkIPC As System.Windows.Forms.CheckBox
    Private WithEvents chkECLA As System.Windows.Forms.CheckBox
    Private WithEvents chkICO As System.Windows.Forms.CheckBox
    Private WithEvents chkCPC As System.Windows.Forms.CheckBox
    Private chkSmart As System.Windows.Forms.CheckBox
    Private lblCount As System.Windows.Forms.Label
#End Region


#Region "IPCList"
    ''' <summary>
    ''' Opening the dialog is refused while a background resolve is running. The user is warned
    ''' first when names stayed unresolved, because ShowSelectDialog clears m_unresolvedClasses and
    ''' replaces the selection.
    ''' </summary>
    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectTree.Click
        Try
            If Me.m_resolveComplete = False Then
                Dim msg As String = "Please wait until your text selection is resolved from the database."
                MsgBox(msg, MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            If Not Me.m_unresolvedClasses Is Nothing Then
                Dim msg As String = "These classes have not been found in the database and will be removed if you continue: " + vbCrLf + m_unresolvedClasses
                Dim result As MsgBoxResult = MsgBox(msg, MsgBoxStyle.OkCancel)
                If result = MsgBoxResult.Cancel Then
                    Exit Sub
                End If
            End If

            ShowSelectDialog()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' The dialog gets a copy of the current checkbox state and selection. Only OK writes its
    ''' results back; the dialog is disposed after either result.
    ''' </summary>
    Public Sub ShowSelectDialog()
        Dim dlg As New SearchArea.FormSelectIPC

        dlg.SmartSelect = chkSmart.Checked
        dlg.ipcSelected = chkIPC.Checked
        dlg.eclaSelected = chkECLA.Checked
        dlg.icoSelected = chkICO.Checked
        dlg.cpcSelected = chkCPC.Checked
        dlg.SetSelectedItems(Me.selectedItems)
        Dim result As DialogResult = dlg.ShowDialog()
        If result = DialogResult.OK Then
            ' Bumping the id makes any running resolve thread drop its results, so it cannot add
            ' entries into the selection the dialog returns.
            Me.m_resolveId += 1
            Me.m_unresolvedClasses = Nothing
            Me.selectedItems.Clear()
            ' selectedItems is empty at this point, so the CheckedChanged events raised here find
            ' nothing to remove and show no prompt.
            chkSmart.Checked = dlg.SmartSelect
            chkIPC.Checked = dlg.ipcSelected
            chkECLA.Checked = dlg.eclaSelected
            chkICO.Checked = dlg.icoSelected
            chkCPC.Checked = dlg.cpcSelected
            Me.selectedItems = dlg.GetSelectedIpcClasses()
            Me.ReloadList()
            Me.SetIPCTextFromList()
        End If
        dlg.Dispose()
    End Sub

    ''' <summary>
    ''' Called on a drag source by the drop target. Ids not in the selection are ignored by
    ''' Dictionary.Remove.
    ''' </summary>
    Public Sub RemIpcItems(ByVal ids As Integer())
        For Each id As Integer In ids
            RemoveSelectedItem(id)
        Next
        ReloadList()
        SetIPCTextFromList()
    End Sub

    ''' <summary>
    ''' Rows follow the dictionary's enumeration order, use the Id as key and carry the item as tag.
    ''' SetCheckBox makes sure a type box covering each item is checked, which only ever adds types.
    ''' </summary>
    Public Sub ReloadList()
        ipcList.Rows.Clear()
        For Each item In selectedItems
            Dim ipc As IPCSelect.IPCItem = item.Value
            ipcList.Rows.Add(ipc.Id, New Object() {ipc.Text}, ipc)
            SetCheckBox(ipc)
        Next
        ' The count label sits just left of the inner tab control, its bottom aligned with that
        ' control's bottom and separated by lblCountSpace.
        If selectedItems.Count > 0 Then
            lblCount.Visible = True
            lblCount.Text = countTextDeEn + selectedItems.Count.ToString()
            lblCount.Left = ipcTab.Left - lblCount.Width - lblCountSpace
            lblCount.Top = ipcTab.Bottom - lblCount.Height
        Else
            lblCount.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Public entry for adding items. Ids already selected are skipped, then both views are
    ''' rebuilt.
    ''' </summary>
    Public Sub AddIpcItems(ipcItems As IPCSelect.IPCItem())
        For Each ipcItm In ipcItems
            AddSelectedItem(ipcItm)
        Next
        ReloadList()
        SetIPCTextFromList()
    End Sub

    Private Sub List_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyData = Keys.Delete Then
            ' Walking from the last row down keeps the indexes of rows not yet visited valid while
            ' rows are removed.
            For i As Integer = ipcList.Rows.Count - 1 To 0 Step -1
                Dim row As SipViewRow = ipcList.Rows.ItemByIndex(i)
                If row.Selected Then
                    Dim ipc As IPCSelect.IPCItem = row.Tag
                    RemoveSelectedItem(ipc.Id)
                    ipcList.Rows.Remove(row)
                End If
            Next
            ReloadList()
            SetIPCTextFromList()
        End If
    End Sub

    ''' <summary>
    ''' Joins the short names with "; ", leaving a trailing separator. For example, two items with
    ''' short names X and Y give "X; Y; ". ParseIpcText splits on ";", so the empty last token is
    ''' skipped.
    ''' </summary>
    Private Sub SetIPCTextFromList()
        Dim sb As New Text.StringBuilder
        For Each item In selectedItems
            Dim ipc As IPCSelect.IPCItem = item.Value
            sb.Append(ipc.GetShortName() & "; ")
        Next
        noTextChange = True
        ipcText.Text = sb.ToString
        noTextChange = False
    End Sub

    ''' <summary>
    ''' Runs on user edits only. It invalidates any running resolve, rebuilds the selection from the
    ''' text, and marks names that match no selected item in orange. It then either starts a resolve
    ''' for those names or ends the wait state at once.
    ''' </summary>
    Private Sub ipcText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ipcText.TextChanged
        Try
            If Me.noTextChange = True Then Exit Sub
            Me.AbortResolveClasses()
            ' A fresh list rather than Clear: an older resolve thread keeps enumerating the list
            ' it started with, and that list must not change under it.
            Me.m_notRecognisedClasses = New List(Of String)
            Me.selectedItems = Me.ParseIpcText(ipcText.Text, Me.m_notRecognisedClasses)
            Me.ReloadList()
            If Me.m_notRecognisedClasses.Count > 0 Then
                Me.StartResolveClasses()
            Else
                Me.m_resolveComplete = True
                Me.m_unresolvedClasses = Nothing
                Me.ResolveCompleted()
            End If
            Me.HighlightUnrecognised(Me.m_notRecognisedClasses, Color.Orange)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The resolve thread calls this too, so the call is moved onto the UI thread when needed.
    ''' </summary>
    Private Sub HighlightUnrecognised(ByVal lst As List(Of String), ByVal clr As Color)
        If (Me.InvokeRequired) Then
            Me.Invoke(New MethodInvoker(Sub() Me.INV_HighlightUnrecognised(lst, clr)))
        Else
            Me.INV_HighlightUnrecognised(lst, clr)
        End If
    End Sub

    ''' <summary>
    ''' Keeps the caret and selection, turns off the box's change event so recolouring is not parsed
    ''' as an edit, and resets everything to black. An entry the parser cannot read is coloured as
    ''' written. A readable entry colours every token whose canonical key (GetKey(True)) is the
    ''' same, so each spelling of one class is marked.
    ''' </summary>
    Private Sub INV_HighlightUnrecognised(ByVal lst As List(Of String), ByVal clr As Color)
        SyncLock (Me)
            Dim selStart As Integer = Me.ipcText.TextBox.SelectionStart
            Dim selLen As Integer = Me.ipcText.TextBox.SelectionLength
            Me.ipcText.TextChangeEventActive = False
            Me.ipcText.TextBox.SelectionStart = 0
            Me.ipcText.TextBox.SelectionLength = Me.ipcText.Text.Length
            Me.ipcText.TextBox.SelectionColor = Color.Black
            Dim parser As New IPCSelect.IPCStringParser
            ' Splits on the same characters as ParseIpcText (LF, CR, ";" and ","). Tokens keep
            ' their surrounding spaces, so HighlightString colours those spaces as well.
            Dim strs() = Me.ipcText.Text.Split(ItoC(10), ItoC(13), ";", ",")
            For Each s As String In lst
                Dim itm As IPCSelect.IPCItem = parser.CreateItemFromKey(s)
                If itm Is Nothing Then
                    Me.HighlightString(s, clr)
                Else
                    For Each t As String In strs
                        Dim itm2 As IPCSelect.IPCItem = parser.CreateItemFromKey(t)
                        If itm2 Is Nothing Then Continue For
                        If itm.GetKey(True) = itm2.GetKey(True) Then
                            Me.HighlightString(t, clr)
                        End If
                    Next
                End If
            Next
            Me.ipcText.TextBox.SelectionStart = selStart
            Me.ipcText.TextBox.SelectionLength = selLen
            Me.ipcText.TextChangeEventActive = True
        End SyncLock
    End Sub

    ''' <summary>
    ''' Case-insensitive; colours every occurrence, including ones inside longer tokens. The next
    ''' search starts one character after the last hit. Example: "a01" in "A01B; A01" colours the
    ''' hits at 0 and 6.
    ''' </summary>
    Private Sub HighlightString(ByVal s As String, ByVal clr As Color)
        Dim i As Integer = Me.ipcText.Text.ToLower.IndexOf(s.ToLower)
        While i > -1
            Me.ipcText.TextBox.SelectionStart = i
            Me.ipcText.TextBox.SelectionLength = s.Length
            Me.ipcText.TextBox.SelectionColor = clr
            i = Me.ipcText.Text.ToLower.IndexOf(s.ToLower, i + 1)
        End While
    End Sub

#End Region

#Region "Glob-Search"
    ''' <summary>
    ''' The global search XML is the same as the concept XML.
    ''' </summary>
    Protected Overrides Sub MakeGlobXML(ByVal prs As Parse, ByVal pos As Integer, ByVal makeShort As Boolean)
        MakeCondXML(prs, pos, makeShort)
    End Sub

#Region "Concept-Search"
    ''' <summary>
    ''' The IPC, F-term and IPC7 columns go into one "ipc" bracket. Each writer adds nothing when it
    ''' has no content, so the bracket can end up empty.
    ''' </summary>
    Private Sub MakeCondXML(ByVal prs As Parse, ByVal pos As Integer, ByVal makeShort As Boolean)
        prs.xmlSrch.AddBrk(pos, "ipc")
        MakeIPCXML(prs, pos, makeShort)
        If FTERM_ENABLED Then
            MakeFTermsXML(prs, pos, makeShort)
        End If
        If IPC7_ENABLED Then
            MakeIPC7XML(prs, pos, makeShort)
        End If
        prs.xmlSrch.CloseBrk()
    End Sub

    ''' <summary>
    ''' No column is written when all four id strings are empty. MakeIPCList already leaves out
    ''' unchecked types, so the checks here only decide which attributes are present, and
    ''' OpenIPCSearch turns each present attribute back into a checked box.
    ''' </summary>
    Private Sub MakeIPCXML(ByVal prs As Parse, ByVal pos As Integer, ByVal makeShort As Boolean)
        Dim ipcStr As String = ""
        Dim eclaStr As String = ""
        Dim icoStr As String = ""
        Dim cpcStr As String = ""

        MakeIPCList(ipcStr, eclaStr, icoStr, cpcStr, makeShort, False)

        If ipcStr.Length = 0 And eclaStr.Length = 0 And icoStr.Length = 0 And cpcStr.Length = 0 Then Exit Sub

        prs.xmlSrch.AddCol("ipc", 0, xmlSearch.compareType.xsIn)
        If chkIPC.Checked Then prs.xmlSrch.AddMoreAttribute("ipclsta", ipcStr)
        If chkECLA.Checked Then prs.xmlSrch.AddMoreAttribute("eclalst", eclaStr)
        If chkICO.Checked Then prs.xmlSrch.AddMoreAttribute("icolst", icoStr)
        If chkCPC.Checked Then prs.xmlSrch.AddMoreAttribute("cpclst", cpcStr)
        If chkSmart.Checked Then
            prs.xmlSrch.AddMoreAttribute("smartsel", "True")
        Else
            prs.xmlSrch.AddMoreAttribute("smartsel", "false")
        End If
        If ipcList.Rows.Count > 0 Then
            ' firstitem is the first grid row's key, then "$$$$$", then its trimmed cell text.
            prs.xmlSrch.AddMoreAttribute("firstitem", ipcList.Rows.ItemByIndex(0).Key.ToString + "$$$$$" + ipcList.Rows.ItemByIndex(0).Cells(0).Value.ToString.Trim)
        End If
        ' OpenIPCSearch treats this value as true only when it equals "1".
        prs.xmlSrch.AddMoreAttribute("wholefam", IncludeWholeFamNum.ToString)

        prs.xmlSrch.CloseCol()
    End Sub

    Private Sub MakeFTermsXML(ByVal prs As Parse, ByVal pos As Integer, ByVal makeShort As Boolean)
        If txtFterms.Text.Length = 0 Then Exit Sub

        ' The raw F-term text goes into the "txt" attribute. OpenFTermsSearch finds it again
        ' through the child whose "val" is "fterms".
        prs.xmlSrch.AddCol("fterms", 0, xmlSearch.compareType.xsEqual)
        prs.xmlSrch.AddMoreAttribute("wholefam", IncludeWholeFamNum.ToString())
        prs.xmlSrch.AddMoreAttribute("txt", txtFterms.Text)
        prs.xmlSrch.CloseCol()
    End Sub

    Private Sub MakeIPC7XML(ByVal prs As Parse, ByVal pos As Integer, ByVal makeShort As Boolean)
        If txtIPC7.Text.Length = 0 Then Exit Sub

        ' Same layout as the F-term column, under "ipc7"; read back by OpenIPC7Search.
        prs.xmlSrch.AddCol("ipc7", 0, xmlSearch.compareType.xsEqual)
        prs.xmlSrch.AddMoreAttribute("wholefam", IncludeWholeFamNum.ToString())
        prs.xmlSrch.AddMoreAttribute("txt", txtIPC7.Text)
        prs.xmlSrch.CloseCol()
    End Sub

    ''' <summary>
    ''' Ids are appended with no separator, and AddIdsFromString splits them again every six
    ''' characters. Each id is padded with zeros to six digits, so an id round-trips when it has at
    ''' most six digits. With makeShort only the first selected item is looked at, whether or not its type was
    ''' appended.
    ''' </summary>
    Private Sub MakeIPCList(ByRef outIpcStr As String, ByRef outEclaStr As String, ByRef outIcoStr As String, ByRef outCpcStr As String, ByVal makeShort As Boolean, ByVal inIsText As Boolean)
        Dim tmp As String = ""

        Dim longIpcStr As New Text.StringBuilder
        Dim longEclaStr As New Text.StringBuilder
        Dim longIcoStr As New Text.StringBuilder
        Dim longCpcStr As New Text.StringBuilder
        For Each ipc As IPCSelect.IPCItem In selectedItems.Values
            ' An item with several type flags goes into each checked list whose flag it has. For
            ' example, Id 42 with the Ipc and Cpc flags, both boxes checked, adds "000042" to both
            ' strings.
            If chkIPC.Checked And (ipc.Type And IPCSelect.IPCItemType.Ipc) = IPCSelect.IPCItemType.Ipc Then longIpcStr.Append(ipc.Id.ToString("D6"))
            If chkECLA.Checked And (ipc.Type And IPCSelect.IPCItemType.Ecla) = IPCSelect.IPCItemType.Ecla Then longEclaStr.Append(ipc.Id.ToString("D6"))
            If chkICO.Checked And (ipc.Type And IPCSelect.IPCItemType.ICO) = IPCSelect.IPCItemType.ICO Then longIcoStr.Append(ipc.Id.ToString("D6"))
            If chkCPC.Checked And (ipc.Type And IPCSelect.IPCItemType.Cpc) = IPCSelect.IPCItemType.Cpc Then longCpcStr.Append(ipc.Id.ToString("D6"))
            If makeShort Then Exit For
        Next

        outIpcStr = longIpcStr.ToString
        outEclaStr = longEclaStr.ToString
        outIcoStr = longIcoStr.ToString
        outCpcStr = longCpcStr.ToString
    End Sub

    ''' <summary>
    ''' The target list is cleared first and then gets the Ids of items that have every bit of t.
    ''' </summary>
    Private Sub GetIPCList(ByVal lst As List(Of Integer), ByVal t As IPCSelect.IPCItemType)
        lst.Clear()
        For Each ipc As IPCSelect.IPCItem In selectedItems.Values
            If (ipc.Type And t) = t Then lst.Add(ipc.Id)
        Next
    End Sub

#End Region
#End Region

#Region "SSearchArea"

    ''' <summary>
    ''' Names ParseIpcText could not match to a selected item; ResolveClasses reads them on its
    ''' worker thread.
    ''' </summary>
    Private m_notRecognisedClasses As List(Of String)
    ''' <summary>
    ''' False only while a resolve thread is current. The dialog button and CheckIsValid refuse to
    ''' proceed while it is false.
    ''' </summary>
    Private m_resolveComplete As Boolean = True
    ''' <summary>
    ''' The names that failed the last completed resolve, one per line; Nothing when none failed.
    ''' </summary>
    Private m_unresolvedClasses As String
    ''' <summary>
    ''' Generation counter. Each start, abort or accepted dialog increments it. A resolve thread
    ''' compares its own copy before touching state, so a superseded run drops its results.
    ''' </summary>
    Private m_resolveId As Integer = 0
    ''' <summary>
    ''' Cleared on abort; the thread itself is not stopped, only made stale through m_resolveId.
    ''' </summary>
    Private m_resolveClassesThread As Threading.Thread

    ''' <summary>
    ''' Splits the box's current text (ipcText.Text). A "#n" token is looked up by Id, first in the
    ''' current selection, then in the database. Any other token is matched against selected keys as
    ''' typed, then through the parser's canonical key. Only items found this way go into the
    ''' result, with duplicates merged by Id. Tokens the parser cannot read are recorded as typed,
    ''' and readable ones that are not selected are recorded by canonical key, for the background
    ''' resolve.
    ''' </summary>
    Private Function ParseIpcText(ByVal text As String, ByVal notRecognisedClasses As List(Of String)) As Dictionary(Of Integer, IPCSelect.IPCItem)

        Dim itms As New Dictionary(Of Integer, IPCSelect.IPCItem)
        Dim splittedStr() = ipcText.Text.Split(ItoC(10), ItoC(13), ";", ",")
        Dim parser As New IPCSelect.IPCStringParser
        For Each str As String In splittedStr
            str = str.Trim
            If (str.Length > 0) Then
                Dim itm As IPCSelect.IPCItem = Nothing
                ' Length > 1 sends a lone "#" to the name branch. "#abc" fails TryParse and is
                ' recorded as unrecognised.
                If str.Length > 1 And str.StartsWith("#") Then  'search ID
                    Dim id As Integer = 0
                    If Integer.TryParse(str.Substring(1), id) Then
                        itm = SearchSelectedItems(id)
                        If itm Is Nothing Then
                            Dim ids(0) As Integer
                            ids(0) = id
                            Dim idLst As Dictionary(Of Integer, IPCSelect.IPCItem) = IPCSelect.IPCList.GetItemsById(ids)
                            ' An Id missing from the database is recorded with its "#", so
                            ' ResolveClasses later fails to parse it and reports it unresolved.
                            If idLst.TryGetValue(id, itm) = False Then notRecognisedClasses.Add(str)
                        End If
                    Else
                        notRecognisedClasses.Add(str)
                    End If
                Else   'Search for name
                    itm = SearchSelectedItems(str)
                    If itm Is Nothing Then              'search for same code
                        Dim tmpItm As IPCSelect.IPCItem = parser.CreateItemFromKey(str)        'resolve the code
                        If tmpItm Is Nothing Then           'if can't resolve - add to not reconignised and don't search for this code
                            notRecognisedClasses.Add(str)
                        Else
                            Dim tmpItmStr As String = tmpItm.GetKey(True)                         'check if has same code
                            itm = SearchSelectedItems(tmpItmStr)
                            If itm Is Nothing Then
                                notRecognisedClasses.Add(tmpItmStr)
                            End If
                        End If
                    End If
                End If
                If itm IsNot Nothing Then   'if found - add to the list
                    If itms.ContainsKey(itm.Id) = False Then itms.Add(itm.Id, itm)
                End If
            End If
        Next
        Return itms
    End Function


    ''' <summary>
    ''' Used for the line feed (10) and carriage return (13) split characters.
    ''' </summary>
    Private Function ItoC(ByVal ascii As Long) As Char
        Return Convert.ToChar(ascii)
    End Function


    ''' <summary>
    ''' The IPC attributes are read from the first child of the document's first node. The F-term
    ''' and IPC7 text is found among that first node's children by their "val" attribute.
    ''' </summary>
    Protected Overrides Sub OpenGlobal(ByVal xDoc As Xml.XmlDocument, ByVal isSearchTest As Boolean)
        OpenIPCSearch(xDoc.FirstChild.FirstChild, isSearchTest)
        If FTERM_ENABLED Then
            OpenFTermsSearch(xDoc)
        End If
        If IPC7_ENABLED Then
            OpenIPC7Search(xDoc)
        End If
    End Sub

    ''' <summary>
    ''' A child without a "val" or "txt" attribute throws. The error is reported and ends the scan,
    ''' leaving the box as it was.
    ''' </summary>
    Private Sub OpenFTermsSearch(ByVal xDoc As XmlDocument)
        Try
            Dim xRL As XmlNode = xDoc.FirstChild

            For Each xRCurr As XmlNode In xRL.ChildNodes
                If xRCurr.Attributes("val").Value = "fterms" Then
                    txtFterms.Text = xRCurr.Attributes("txt").Value.ToString
                End If
            Next

        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub OpenIPC7Search(ByVal xDoc As XmlDocument)
        Try
            Dim xRL As XmlNode = xDoc.FirstChild

            For Each xRCurr As XmlNode In xRL.ChildNodes
                If xRCurr.Attributes("val").Value = "ipc7" Then
                    txtIPC7.Text = xRCurr.Attributes("txt").Value.ToString
                End If
            Next

        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' All type boxes and smart selection are cleared, then each type whose attribute exists is
    ''' checked again. "ipclstc" ids are appended to the IPC ids without touching a box. When no ids
    ''' are present it returns there, leaving the boxes cleared and the selection unchanged.
    ''' isSearchTest is passed on as makeShort, so only the first id of each list is loaded.
    ''' </summary>
    Private Sub OpenIPCSearch(ByVal parNde As XmlNode, ByVal isSearchTest As Boolean)
        Dim ipcStr As String = ""
        Dim eclaStr As String = ""
        Dim icoStr As String = ""
        Dim cpcStr As String = ""

        Try
            ' Each change fires chkIPC_CheckedChanged, so when items are already selected,
            ' clearing the boxes can raise its removal prompt.
            chkIPC.Checked = False
            chkECLA.Checked = False
            chkICO.Checked = False
            chkCPC.Checked = False
            chkSmart.Checked = False

            'Type is boolean so check for 1 or 0
            If parNde.Attributes.GetNamedItem("wholefam") IsNot Nothing Then
                If parNde.Attributes.GetNamedItem("wholefam").Value.Equals("1") Then
                    Me.IncludeWholeFam = True
                Else
                    Me.IncludeWholeFam = False
                End If
            End If

            If parNde.Attributes.GetNamedItem("ipclsta") IsNot Nothing Then
                ipcStr = parNde.Attributes.GetNamedItem("ipclsta").Value
                chkIPC.Checked = True
            End If

            If parNde.Attributes.GetNamedItem("ipclstc") IsNot Nothing Then
                ipcStr = ipcStr + parNde.Attributes.GetNamedItem("ipclstc").Value
            End If

            If parNde.Attributes.GetNamedItem("eclalst") IsNot Nothing Then
                eclaStr = parNde.Attributes.GetNamedItem("eclalst").Value()
                chkECLA.Checked = True
            End If

            If parNde.Attributes.GetNamedItem("icolst") IsNot Nothing Then
                icoStr = parNde.Attributes.GetNamedItem("icolst").Value
                chkICO.Checked = True
            End If

            If parNde.Attributes.GetNamedItem("cpclst") IsNot Nothing Then
                cpcStr = parNde.Attributes.GetNamedItem("cpclst").Value
                chkCPC.Checked = True
            End If

            If ipcStr.Length = 0 And eclaStr.Length = 0 And icoStr.Length = 0 And cpcStr.Length = 0 Then Exit Sub

            ' Once any id list is present, a missing "smartsel" attribute throws, and the error is
            ' reported by the catch below.
            If parNde.Attributes.GetNamedItem("smartsel").Value.ToLower = "true" Then
                chkSmart.Checked = True
            End If

            Dim allLst As List(Of IPCSelect.IPCItem) = SBIPC.GetDistinctIpcLst(ipcStr, eclaStr, icoStr, cpcStr, isSearchTest)
            InitIPCList(allLst.ToArray, isSearchTest)
            ipcTab.SelectTab(ipcTab.TabPages("tabList"))

        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the whole selection. Dictionary.Add throws ArgumentException when the array holds
    ''' the same Id twice.
    ''' </summary>
    Public Sub InitIPCList(ByVal ipcLst As IPCSelect.IPCItem())
        Me.InitIPCList(ipcLst, False)
    End Sub

    ''' <summary>
    ''' The boxes are set before the new selection is stored, so their CheckedChanged events are
    ''' checked against the old selection.
    ''' </summary>
    Public Sub InitIPCList(ByVal ipcLst As IPCSelect.IPCItem(), ByVal eclaChk As Boolean, ByVal cpcChk As Boolean, ByVal icoChk As Boolean, ByVal ipcChk As Boolean, ByVal smrtChk As Boolean)
        Me.InitIPCList(ipcLst, False, eclaChk, cpcChk, icoChk, ipcChk, smrtChk)
    End Sub

    Private Sub InitIPCList(ByVal ipcLst() As IPCSelect.IPCItem, ByVal isSearchTest As String)
        Me.selectedItems = New Dictionary(Of Integer, IPCSelect.IPCItem)
        For Each i As IPCSelect.IPCItem In ipcLst
            Me.selectedItems.Add(i.Id, i)
        Next
        Me.ReloadList()
        SetIPCTextFromList()
        Me.ipcTab.SelectTab(Me.ipcTab.TabPages("tabList"))
    End Sub

    Private Sub InitIPCList(ByVal ipcLst() As IPCSelect.IPCItem, ByVal isSearchTest As String, ByVal eclaChk As Boolean, ByVal cpcChk As Boolean, ByVal icoChk As Boolean, ByVal ipcChk As Boolean, ByVal smrtChk As Boolean)
        chkCPC.Checked = cpcChk
        chkECLA.Checked = eclaChk
        chkICO.Checked = icoChk
        chkIPC.Checked = ipcChk
        chkSmart.Checked = smrtChk
        Me.selectedItems = New Dictionary(Of Integer, IPCSelect.IPCItem)
        For Each i As IPCSelect.IPCItem In ipcLst
            Me.selectedItems.Add(i.Id, i)
        Next
        Me.ReloadList()
        SetIPCTextFromList()
        Me.ipcTab.SelectTab(Me.ipcTab.TabPages("tabList"))
    End Sub


    ''' <summary>
    ''' Ids are collected from the four strings in order, with duplicates across lists dropped, and
    ''' then looked up in one database call. Ids the database does not return are left out, and
    ''' order follows first occurrence. Example: strIpc "000042000007" and strCpc "000042" give Ids
    ''' 42 then 7.
    ''' </summary>
    Public Shared Function GetDistinctIpcLst(ByVal strIpc As String, ByVal strEcla As String, ByVal strIco As String, ByVal strCpc As String, ByVal makeShort As Boolean) As List(Of IPCSelect.IPCItem)
        Dim ipcIds As New List(Of Integer)
        AddIdsFromString(ipcIds, strIpc, makeShort)
        AddIdsFromString(ipcIds, strEcla, makeShort)
        AddIdsFromString(ipcIds, strIco, makeShort)
        AddIdsFromString(ipcIds, strCpc, makeShort)

        Dim ipcDic As Dictionary(Of Integer, IPCSelect.IPCItem) = IPCSelect.IPCList.GetItemsById(ipcIds.ToArray)

        Dim ipc As New List(Of IPCSelect.IPCItem)
        Dim itm As IPCSelect.IPCItem = Nothing
        For Each id As Integer In ipcIds
            If ipcDic.TryGetValue(id, itm) Then
                ipc.Add(itm)
            End If
        Next
        Return ipc
    End Function

    ''' <summary>
    ''' The loop runs up to str.Length inclusive, so the last full chunk is read when i reaches the
    ''' end. Example: "000042000007" reads "000042" at i = 6 and "000007" at i = 12. A trailing
    ''' partial chunk is ignored, an empty string adds nothing, and a chunk that is not a number
    ''' throws FormatException.
    ''' </summary>
    Private Shared Sub AddIdsFromString(ByVal idLst As List(Of Integer), ByVal str As String, ByVal makeShort As Boolean)
        Dim i As Integer
        Dim l As Long
        For i = 0 To str.Length Step 1
            If (i Mod 6 = 0 And i > 0) Then
                l = Convert.ToInt64(str.Substring(i - 6, 6))
                If idLst.Contains(l) Then
                Else
                    idLst.Add(l)
                End If
                If makeShort Then Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Example: a block 614 wide gives tabMain 600, the inner tab control 438 (150 + 12 kept for
    ''' the button and checkbox column) and each text box 588.
    ''' </summary>
    Protected Overrides Sub OnLayoutPerformed()
        MyBase.OnLayoutPerformed()
        If Me.tabMain IsNot Nothing Then Me.tabMain.Width = Me.Width - 14
        If Me.ipcTab IsNot Nothing Then Me.ipcTab.Width = Me.tabMain.Width - (150 + 12)
        If Me.txtFterms IsNot Nothing Then Me.txtFterms.Width = Me.tabMain.Width - 12
        If Me.txtIPC7 IsNot Nothing Then Me.txtIPC7.Width = Me.tabMain.Width - 12
    End Sub

    Private Sub ipcTab_Selected(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles ipcTab.Selected
        If e.Action = TabControlAction.Selected Then
            If e.TabPage.Name.Equals("tabText") Then
                IPCTab_TabSelect(True)
            Else
                IPCTab_TabSelect(False)
            End If
        End If
    End Sub


    ''' <summary>
    ''' The offer checkbox only affects typed text, so it is shown only with the Text sub-tab.
    ''' </summary>
    Private Sub IPCTab_TabSelect(ByVal isTabTxt As Boolean)
        If isTabTxt Then
            isText = True
            chkEnableOffer.Visible = True
        Else
            isText = False
            chkEnableOffer.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Text in either optional tab satisfies the block on its own and skips the class checks.
    ''' Otherwise it throws while a resolve runs, when names stayed unresolved, or when nothing is
    ''' selected.
    ''' </summary>
    Protected Overrides Sub CheckIsValid()
        Dim hasText As Boolean = False

        If FTERM_ENABLED AndAlso txtFterms IsNot Nothing AndAlso txtFterms.Text.Length > 0 Then
            hasText = True
        End If
        If IPC7_ENABLED AndAlso txtIPC7 IsNot Nothing AndAlso txtIPC7.Text.Length > 0 Then
            hasText = True
        End If

        If hasText = False Then
            If Me.m_resolveComplete = False Then
                Throw New Exception("Please wait until all ipc items are resolved from database.")
            End If
            If Me.m_unresolvedClasses IsNot Nothing Then
                Throw New Exception("Classes not found:" + vbCrLf + m_unresolvedClasses)
            End If
            If Me.selectedItems.Count = 0 Then
                Throw New Exception(LocalisationDb.GetLng(2344))
            End If
        End If
    End Sub

    ''' <summary>
    ''' The block never reports itself empty; CheckIsValid does the emptiness checks instead.
    ''' </summary>
    Public Overrides Function CheckIsEmpty() As Boolean
        Return False
    End Function

    Public Overrides Sub SetFocus()
        ipcText.Focus()
    End Sub

    Public Overrides Sub ClearBlock()
        ' A running resolve is invalidated, so it adds no class back and leaves no unresolved
        ' names behind.
        Me.AbortResolveClasses()
        Me.m_resolveComplete = True
        Me.m_unresolvedClasses = Nothing
        Me.ResolveCompleted()
        selectedItems.Clear()
        ReloadList()
        SetIPCTextFromList()
    End Sub
#End Region


#Region "SelectedItems"
    ''' <summary>
    ''' Linear, case-insensitive match on each item's canonical key; the first hit wins.
    ''' </summary>
    Private Function SearchSelectedItems(ByVal s As String) As IPCSelect.IPCItem
        s = s.ToLower()
        For Each i As IPCSelect.IPCItem In Me.selectedItems.Values
            If i.GetKey(True).ToLower() = s Then Return i
        Next
        Return Nothing
    End Function


    Private Function SearchSelectedItems(ByVal id As Integer) As IPCSelect.IPCItem
        For Each i As IPCSelect.IPCItem In Me.selectedItems.Values
            If i.Id = id Then Return i
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The increment makes the new thread's rid the current one and every older thread's stale. The
    ''' wait cursor and orange count stay until ResolveCompleted.
    ''' </summary>
    Private Sub StartResolveClasses()
        Me.m_resolveId += 1
        Me.m_resolveComplete = False
        Me.m_resolveClassesThread = New Threading.Thread(AddressOf Me.ResolveClasses)
        Me.m_resolveClassesThread.Start(Me.m_resolveId)
        Me.ipcText.UseWaitCursor = True
        Me.lblCount.ForeColor = Color.Orange
    End Sub

    ''' <summary>
    ''' Only invalidates the running thread. m_resolveComplete and the wait state are left for the
    ''' caller to reset.
    ''' </summary>
    Private Sub AbortResolveClasses()
        Me.m_resolveId += 1
        Me.m_resolveClassesThread = Nothing
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. Each name is parsed, then searched in the database; found items
    ''' are added on the UI thread. Names that fail either step are gathered into the unresolved
    ''' text and into the list coloured red. A stale rid exits without touching shared state, which
    ''' the newer run owns.
    ''' </summary>
    Private Sub ResolveClasses(ByVal rid As Integer)
        Try
            Dim unresolved As New Text.StringBuilder
            Dim nrOfUnresolved As Integer = 0
            Dim resolved As New List(Of String)
            Dim parser As New IPCSelect.IPCStringParser
            ' The field is read once when the loop starts, so a new list assigned later by
            ' ipcText_TextChanged does not affect this run.
            For Each key As String In Me.m_notRecognisedClasses
                Dim itm As IPCSelect.IPCItem = parser.CreateItemFromKey(key)
                If itm Is Nothing Then
                    nrOfUnresolved += 1
                    unresolved.AppendLine(key)
                    resolved.Add(key)
                Else
                    Dim dbItm As IPCSelect.IPCItem = IPCSelect.IPCList.SearchOneItem(itm)
                    If dbItm Is Nothing Then
                        nrOfUnresolved += 1
                        unresolved.AppendLine(key)
                        resolved.Add(key)
                    Else
                        ' Checked here and again inside the delegate, because the UI thread can
                        ' bump the id between the two checks.
                        If rid = m_resolveId Then
                            ' Invoke blocks until the row is on the list, so rows appear in
                            ' resolve order. The item is added to selectedItems on the UI thread,
                            ' before the count label reads it.
                            Me.ipcList.Invoke(New MethodInvoker(Sub()
                                                                     If rid = m_resolveId Then
                                                                         Me.AddSelectedItem(dbItm)
                                                                         Me.AfterClassResolved(dbItm)
                                                                     End If
                                                                 End Sub))
                        Else
                            Exit Sub
                        End If
                    End If
                End If
            Next
            ' Only the current run publishes its outcome. m_resolveComplete is set on the worker
            ' thread before the UI reset is invoked.
            If rid = m_resolveId Then
                If nrOfUnresolved > 0 Then
                    m_unresolvedClasses = unresolved.ToString
                Else
                    m_unresolvedClasses = Nothing
                End If
                m_resolveComplete = True
                HighlightUnrecognised(resolved, Color.Red)
                Me.ipcText.Invoke(New MethodInvoker(Sub() Me.ResolveCompleted()))
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Ends the wait state started by StartResolveClasses; runs on the UI thread.
    ''' </summary>
    Private Sub ResolveCompleted()
        Me.ipcText.UseWaitCursor = False
        Me.lblCount.ForeColor = Color.Black
    End Sub
    ''' <summary>
    ''' Appends one row instead of calling ReloadList, and leaves the text box untouched so the
    ''' user's typing is not rewritten.
    ''' </summary>
    Private Sub AfterClassResolved(ByVal ipcItem As IPCSelect.IPCItem)
        Me.ipcList.Rows.Add(ipcItem.Id, New Object() {ipcItem.Text}, ipcItem)
        SetCheckBox(ipcItem)
        Me.lblCount.Visible = True
        Me.lblCount.Text = countTextDeEn + Me.selectedItems.Count.ToString()
    End Sub

    ''' <summary>
    ''' The first item stored under an Id is kept; later ones with the same Id are ignored.
    ''' </summary>
    Private Sub AddSelectedItem(ByVal item As IPCSelect.IPCItem)
        If Me.selectedItems.ContainsKey(item.Id) = False Then
            Me.selectedItems.Add(item.Id, item)
        End If
    End Sub

    Private Sub RemoveSelectedItem(ByVal ipcId As Integer)
        selectedItems.Remove(ipcId)
    End Sub

    ''' <summary>
    ''' Checks only one box, by priority IPC, CPC, ECLA, ICO. For example, an item with the Cpc and
    ''' Ecla flags checks CPC only. This fires chkIPC_CheckedChanged, but adding a type never leaves
    ''' an item uncovered.
    ''' </summary>
    Private Sub SetCheckBox(ByVal ipcItem As IPCSelect.IPCItem)
        If (ipcItem.Type And IPCSelect.IPCItemType.Ipc) = IPCSelect.IPCItemType.Ipc Then
            Me.chkIPC.Checked = True
            Exit Sub
        End If
        If (ipcItem.Type And IPCSelect.IPCItemType.Cpc) = IPCSelect.IPCItemType.Cpc Then
            Me.chkCPC.Checked = True
            Exit Sub
        End If
        If (ipcItem.Type And IPCSelect.IPCItemType.Ecla) = IPCSelect.IPCItemType.Ecla Then
            Me.chkECLA.Checked = True
            Exit Sub
        End If
        If (ipcItem.Type And IPCSelect.IPCItemType.ICO) = IPCSelect.IPCItemType.ICO Then
            Me.chkICO.Checked = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Shared by all four type boxes. It collects items with none of the checked types and asks
    ''' whether to remove them. No re-checks a covering box for each one through SetCheckBox, which
    ''' fires this handler again and now finds them covered. Example: an ECLA-only item with ECLA
    ''' unchecked gives one to remove; No re-checks ECLA.
    ''' </summary>
    Private Sub chkIPC_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkICO.CheckedChanged, chkIPC.CheckedChanged, chkECLA.CheckedChanged, chkCPC.CheckedChanged
        Try
            Dim chkTypes As IPCSelect.IPCItemType = Me.GetCheckTypes
            Dim toRemove As New List(Of IPCSelect.IPCItem)
            For Each kvp As KeyValuePair(Of Integer, IPCSelect.IPCItem) In Me.selectedItems
                ' With every box cleared, chkTypes is NONE, so every selected item is listed.
                If (kvp.Value.Type And chkTypes) = IPCSelect.IPCItemType.NONE Then toRemove.Add(kvp.Value)
            Next
            If toRemove.Count > 0 Then
                Dim result As MsgBoxResult = MsgBox("Remove " + toRemove.Count.ToString + " Classes?", MsgBoxStyle.YesNo)
                If result = MsgBoxResult.Yes Then
                    For Each ipcItm As IPCSelect.IPCItem In toRemove
                        Me.selectedItems.Remove(ipcItm.Id)
                    Next
                    Me.ReloadList()
                    Me.SetIPCTextFromList()
                ElseIf result = MsgBoxResult.No Then
                    For Each ipcItm As IPCSelect.IPCItem In toRemove
                        Me.SetCheckBox(ipcItm)
                    Next
                End If
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starts from the enum's zero value and ORs in the flag of each checked box.
    ''' </summary>
    Private Function GetCheckTypes() As IPCSelect.IPCItemType
        Dim chkTypes As IPCSelect.IPCItemType
        If Me.chkIPC.Checked Then chkTypes = (chkTypes Or IPCSelect.IPCItemType.Ipc)
        If Me.chkCPC.Checked Then chkTypes = (chkTypes Or IPCSelect.IPCItemType.Cpc)
        If Me.chkECLA.Checked Then chkTypes = (chkTypes Or IPCSelect.IPCItemType.Ecla)
        If Me.chkICO.Checked Then chkTypes = (chkTypes Or IPCSelect.IPCItemType.ICO)
        Return chkTypes
    End Function

#End Region


    ''' <summary>
    ''' Class ids take priority. With no ids, the F-term text is used, then the IPC7 text, and with
    ''' neither it throws InvalidOperationException. The F-term text wins when both are filled.
    ''' </summary>
    Public Overrides Function GetSearch() As SearchBase
        Dim ipcSrch As New IpcSearch
        If Me.chkIPC.Checked Then Me.GetIPCList(ipcSrch.IpcList, IPCSelect.IPCItemType.Ipc)
        If Me.chkECLA.Checked Then Me.GetIPCList(ipcSrch.EclaList, IPCSelect.IPCItemType.Ecla)
        If Me.chkICO.Checked Then Me.GetIPCList(ipcSrch.IcoList, IPCSelect.IPCItemType.ICO)
        If Me.chkCPC.Checked Then Me.GetIPCList(ipcSrch.CpcList, IPCSelect.IPCItemType.Cpc)
        ipcSrch.smartSel = Me.chkSmart.Checked
        ipcSrch.FullFamily = Me.IncludeWholeFam
        If (ipcSrch.IpcList.Count + ipcSrch.CpcList.Count + ipcSrch.EclaList.Count + ipcSrch.IcoList.Count) = 0 Then
            If FTERM_ENABLED AndAlso Not String.IsNullOrEmpty(txtFterms.Text) Then
                Dim ftSearch As New FTermSearch()
                ftSearch.Text = txtFterms.Text
                ftSearch.FullFamily = IncludeWholeFam
                Return ftSearch
            ElseIf IPC7_ENABLED AndAlso Not String.IsNullOrEmpty(txtIPC7.Text) Then
                Dim i7Search As New Ipc7Search()
                i7Search.Text = txtIPC7.Text
                i7Search.FullFamily = IncludeWholeFam
                Return i7Search
            Else
                Throw New InvalidOperationException()
            End If

        End If
        Return ipcSrch
    End Function
End Class
