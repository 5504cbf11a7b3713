' Implements a simple-search block that selects IPC classes either from a tree dialog, from a list
' that accepts drag and drop, or from free text the user types. Every path ends in the dictionary
' selectedItems, keyed by item Id. ReloadList and SetIPCTextFromList render that dictionary into
' the list tab and the text tab. Typed entries that match no current item are parsed and looked up
' on a background thread, guarded by the generation counter m_resolveId. CheckIsValid blocks a
' search until that lookup finishes. MakeCondXML, OpenSearch and GetSearch turn the selection into
' the search XML, read it back, and turn it into an IpcSearch object.
Imports System.Xml
Imports System.Collections
Imports INavOptions
Imports Common.Controls
Imports IPCSelect
Imports LngSelect

Public Class SSBIPC
    Inherits BaseSimpleSearchBlock

    Private WithEvents btnSelectTree As SipSimpleButton
    Private WithEvents ipcTab As TabControl
    Private WithEvents ipcText As SmartIpcBox
    Private WithEvents chkEnableOffer As CheckBox
    ''' <summary>
    ''' Single source of truth for the selection, keyed by Id so one class appears once even when
    ''' typed in several spellings; the list rows and the text box are both rebuilt from it.
    ''' </summary>
    Private selectedItems As New Dictionary(Of Integer, IPCItem)
    Private ipcList As SipExtendedView
    ''' <summary>
    ''' The four contains flags choose which scheme lists MakeCondXML and GetSearch emit; they are
    ''' set from the dialog or from a loaded search, with IPC on by default.
    ''' </summary>
    Private containsIPC As Boolean
    Private containsECLA As Boolean
    Private containsICO As Boolean
    Private containsCPC As Boolean
    Private chkSmart As CheckBox
    Private lblCount As Label
    Private isText As Boolean = False
    ''' <summary>
    ''' Set while SetIPCTextFromList writes the text box, so ipcText_TextChanged does not parse that
    ''' generated text back into the selection.
    ''' </summary>
    Private noTextChange As Boolean = False
    Private countTextDeEn As String = ""

    Private m_notRecognisedClasses As List(Of String)
    ''' <summary>
    ''' Generation counter for background resolving: each start, abort or dialog OK bumps it, and a
    ''' worker whose rid no longer matches stops touching shared state.
    ''' </summary>
    Private m_resolveId As Integer = 0
    ''' <summary>
    ''' False only while a resolve thread is running; btnSelect_Click and CheckIsValid refuse to
    ''' proceed until it is True again.
    ''' </summary>
    Private m_resolveComplete As Boolean = True
    ''' <summary>
    ''' Newline-separated entries the last resolve could not find, or Nothing when all were found; a
    ''' non-Nothing value makes CheckIsValid fail.
    ''' </summary>
    Private m_unresolvedClasses As String
    Private m_resolveClassesThread As Threading.Thread


    Sub New()
        MyBase.New()
    End Sub

    'Initialize Search Block
    Public Overrides Sub InitBlock()
        MyBase.InitBlock()

        meTitleExpand = LocalisationDb.GetLng(2392) ' "IPC"
        meTitleCollapsed = meTitleExpand
        Title = "Simple" & meTitleExpand
        'Special Settings for SBIPC
        lblTitle.Text = "IPC"

        lblImg.Image = My.Resources.node_tree
        meHelpLinkKey = "G_Lnk_Help_SBIpc"
    End Sub

    Protected Overrides Sub SetExampleText(ByVal ctrlExampleText As System.Windows.Forms.TextBox)
        ' The example hint is sized and placed to overlay the text box and is parented inside
        ' ipcText, so it moves with the text tab.
        ctrlExampleText.Size = New System.Drawing.Size(450, 8)
        ctrlExampleText.Location = New System.Drawing.Point(155, 8)
        ctrlExampleText.Text = "A23C 19/ 02; A23C 19/ 06"
        ipcText.Controls.Add(ctrlExampleText)
        ctrlExampleText.BringToFront()
    End Sub

    Protected Overrides Sub SetSize(ByVal inSmallHeight As Integer, ByVal inBigHeight As Integer)

        ' The big height is fixed at 85 whatever the caller passes, so the block keeps the height
        ' the tab control was laid out for.
        MyBase.SetSize(inSmallHeight, 85)
    End Sub

    'Create SBIPC - controls for TA
    Protected Overrides Sub CreateControls()
        ' Each control is created through MakeCtrl with a name, size, location and a number;
        ' AddControls later attaches them to the block.
        btnSelectTree = MakeCtrl(New SipSimpleButton, "btnSelect", New Size(140, 20), New Point(10, 28), 47)
        ipcList = MakeCtrl(New SipExtendedView, "lstRes", New Size(0, 84), New Point(155, 8), 0)
        ipcText = MakeCtrl(New SmartIpcBox, "txtIpc", New Size(0, 8), New Point(155, 8), 0)
        ipcTab = MakeCtrl(New TabControl, "tabIpc", New Size(0, 70), New Point(155, 8), 0)
        chkSmart = MakeCtrl(New CheckBox, "chkSmart", New Size(95, 20), New Point(12, 53), 1751) 'Smart Selection
        chkEnableOffer = MakeCtrl(New CheckBox, "chkEnableOffer", New Size(180, 20), New Point(280, 8), 2519)
        lblCount = MakeCtrl(New Label, "lstCount", New Size(50, 12), New Point(75, 110), 0)


        lblCount.Text = "0"
        lblCount.TextAlign = ContentAlignment.BottomRight
        lblCount.AutoSize = True
        lblCount.Visible = False

        ' Prefix for the count label, so a selection of 3 items displays as that localized text,
        ' then ": 3".
        countTextDeEn = LocalisationDb.GetLng(1050) & ": "

        containsIPC = True
        chkSmart.Checked = True

        ' The offer option is a persisted setting read once here; chkEnableOffer_CheckedChanged
        ' writes it back when the user toggles it.
        chkEnableOffer.Checked = SimpleInterface.Default.OptionBool("ipcMakeOffer")
        ipcText.EnableOffer = SimpleInterface.Default.OptionBool("ipcMakeOffer")
        ' Hidden here and shown only when the text tab is active, because the offer only affects
        ' typing in ipcText.
        chkEnableOffer.Visible = False


        ipcText.BorderStyle = BorderStyle.None

        ipcList.Dock = DockStyle.Fill
        ipcText.Dock = DockStyle.Fill

        ipcTab.TabPages.Add("tabList", "List")
        ipcTab.TabPages.Add("tabText", "Text")

        ipcTab.TabPages.Item("tabList").Controls.Add(ipcList)
        ipcTab.TabPages.Item("tabText").Controls.Add(ipcText)

        ' Columns.Add returns the new column's index, which is used at once to widen that single
        ' column to the list's width.
        ipcList.Columns.Item(ipcList.Columns.Add("ipcCol", "IPC")).Width = ipcList.Width
        ipcList.ColumnHeadersVisible = False
        ipcList.AllowUserToDeleteRows = False
        ipcList.ScrollBars = ScrollBars.Vertical
        ipcList.RowHeight = 15
        ipcList.ResizeColumn = 0
        ipcList.AllowDrop = True
        ' PreDragDrop fills the drag payload before a drag leaves the list; the other handlers
        ' accept payloads dropped onto it.
        AddHandler ipcList.PreDragDrop, AddressOf List_PreDragDrop
        AddHandler ipcList.DragEnter, AddressOf List_DragEnter
        AddHandler ipcList.DragDrop, AddressOf List_DragDrop
        AddHandler ipcList.KeyDown, AddressOf List_KeyDown

        ' The block opens on the text tab; IPCTab_TabSelect is called directly so isText and the
        ' offer box match that tab from the start.
        ipcTab.SelectTab(ipcTab.TabPages.Item("tabText"))
        IPCTab_TabSelect(True)

    End Sub

#Region "Drag Drop"
    ''' <summary>
    ''' data is ByRef so a payload created here reaches the caller; it carries the selected IPCItems
    ''' under "ipclist" and this block under "sbipc", the two keys List_DragDrop reads.
    ''' </summary>
    Public Sub List_PreDragDrop(ByRef data As Object, ByRef allowedEffects As DragDropEffects, ByVal control As Boolean, ByVal shift As Boolean, ByVal alt As Boolean)
        If data Is Nothing Then
            data = New DataObject()
        End If
        Dim arr As New Generic.List(Of IPCItem)
        For Each row As SipViewRow In ipcList.SelectedRows
            arr.Add(row.Tag)
        Next
        data.SetData("ipclist", arr.ToArray)
        data.SetData("sbipc", Me)
    End Sub

    Public Sub List_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        ' Only drags carrying an "ipclist" payload are accepted; anything else leaves the effect
        ' unset, so the drop is refused.
        If e.Data.GetDataPresent("ipclist") Then
            e.Effect = DragDropEffects.All
        End If
    End Sub

    Public Sub List_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        If e.Data.GetDataPresent("ipclist") Then
            Dim ipcItems() As IPCSelect.IPCItem = e.Data.GetData("ipclist")
            For Each item As IPCSelect.IPCItem In ipcItems
                ' An Id that is already selected keeps its place, as on a drop onto this list itself.
                selectedItems(item.Id) = item
            Next
            ' The list and the text are rebuilt after the merge so both show the new selection.
            ReloadList()
            SetIPCTextFromList()
        End If
        ' A class block of the advanced search gives the classes up; a drop of this list onto
        ' itself leaves it as it was.
        If TypeOf e.Data.GetData("sbipc") Is SBIPC Then
            Dim srcBlock As SBIPC = e.Data.GetData("sbipc")
            srcBlock.RemIpcItems(Array.ConvertAll(Of IPCItem, Integer)(e.Data.GetData("ipclist"), Function(x) x.Id))
        End If
    End Sub

#End Region

    Private Sub chkEnableOffer_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableOffer.CheckedChanged
        ipcText.EnableOffer = chkEnableOffer.Checked
        SimpleInterface.Default.OptionBool("ipcMakeOffer") = chkEnableOffer.Checked
    End Sub

    Protected Overrides Sub AddControls()
        AddControl(btnSelectTree)
        AddControl(chkSmart)
        AddControl(chkEnableOffer)
        AddControl(ipcTab)
        AddControl(lblCount)
    End Sub


    'Open IPC-Tree Dialog
    Private Sub btnSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectTree.Click

        Try
            ' A running resolve could still add items, so opening the dialog now would hand it a
            ' selection that is about to change.
            If m_resolveComplete = False Then
                MsgBox("Please wait until your text selection is resolved from the database.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
                Return
            End If

            If Not m_unresolvedClasses Is Nothing Then
                Dim res As MsgBoxResult
                ' OkOnly is zero, so the box shows OK and Cancel; the unresolved entries are not
                ' in selectedItems, so they are absent from the dialog and vanish on OK.
                res = MsgBox("These classes have not been found in the database and will be removed if you continue: " & vbNewLine & m_unresolvedClasses, _
                             MsgBoxStyle.OkOnly + MsgBoxStyle.OkCancel)
                If res = MsgBoxResult.Cancel Then
                    Return
                End If
            End If

            ShowSelectDialog()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
        End Try


    End Sub

    ''' <summary>
    ''' Opens the tree dialog seeded with the current selection and flags. Only the IPC scheme is
    ''' enabled there, but the previous ECLA, ICO and CPC flags are passed in and read back. Cancel
    ''' changes nothing.
    ''' </summary>
    Public Sub ShowSelectDialog()
        Dim ssel As New FormSelectIPC()
        ssel.SetSelectedItems(selectedItems)
        ssel.SmartSelect = chkSmart.Checked
        ssel.ipcSelected = containsIPC
        ssel.eclaSelected = containsECLA
        ssel.icoSelected = containsICO
        ssel.cpcSelected = containsCPC
        ssel.ipcEnabled = True
        ssel.eclaEnabled = False
        ssel.icoEnabled = False
        ssel.cpcEnabled = False

        If ssel.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' Bumping the id discards any resolve still running, since the dialog's result
            ' replaces the whole selection, including classes still pending.
            m_resolveId += 1
            m_unresolvedClasses = Nothing

            chkSmart.Checked = ssel.SmartSelect
            containsIPC = ssel.ipcSelected
            containsECLA = ssel.eclaSelected
            containsICO = ssel.icoSelected
            containsCPC = ssel.cpcSelected
            selectedItems = ssel.GetSelectedIpcClasses()

            ReloadList()
            SetIPCTextFromList()
        End If
        ' Disposed on both OK and Cancel, after its results have been copied out.
        ssel.Dispose()

        HideExampleText()
    End Sub

    ''' <summary>
    ''' Rebuilds every row from selectedItems, using the Id as row key, the item text as the single
    ''' cell and the item as the tag that drag, delete and MakeCondXML read back.
    ''' </summary>
    Public Sub ReloadList()
        ipcList.Rows.Clear()

        Dim ipc As IPCItem
        For Each entry As KeyValuePair(Of Integer, IPCItem) In selectedItems
            ipc = entry.Value
            ipcList.Rows.Add(ipc.Id, New Object() {ipc.Text}, ipc)
        Next
        If selectedItems.Count > 0 Then
            lblCount.Visible = True
            lblCount.Text = countTextDeEn & selectedItems.Count.ToString()
            ' The count label sits just left of the tab control, bottom-aligned with it, so its
            ' position is recomputed each time its width changes.
            lblCount.Left = ipcTab.Left - lblCount.Width - 3
            lblCount.Top = ipcTab.Bottom - lblCount.Height
        Else
            lblCount.Visible = False
        End If
    End Sub

    Private Sub List_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyData = Keys.Delete Then
            'Del Items from List.
            For i As Integer = ipcList.Rows.Count - 1 To 0 Step -1
                Dim row As SipViewRow = ipcList.Rows.ItemByIndex(i)
                If row.Selected Then
                    Dim ipcClass As IPCItem = row.Tag
                    selectedItems.Remove(ipcClass.Id)
                    ipcList.Rows.Remove(row)
                End If
            Next

            ' Rebuilds the list and regenerates the text so the text tab no longer names the
            ' deleted classes.
            ReloadList()
            SetIPCTextFromList()
        End If
    End Sub

#Region "Text"

    ''' <summary>
    ''' Writes each selected item's short name followed by "; ", so two items give "A23C 19/02; A23C
    ''' 19/06; ", text that ParseIpcText splits back into the same items.
    ''' </summary>
    Private Sub SetIPCTextFromList()
        Dim sb As New Text.StringBuilder
        For Each entry As KeyValuePair(Of Integer, IPCItem) In selectedItems
            Dim ipc As IPCItem = entry.Value
            sb.Append(ipc.GetShortName() & "; ")
        Next
        noTextChange = True
        ipcText.Text = sb.ToString()
        noTextChange = False
    End Sub

    Private Sub ipcText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ipcText.TextChanged
        ' Any user edit cancels a pending resolve, then the selection is rebuilt from the text
        ' alone, so classes deleted from the text also leave the selection.
        If Not noTextChange Then
            AbortResolveClasses()

            m_notRecognisedClasses = New List(Of String)

            selectedItems = ParseIpcText(ipcText.Text, m_notRecognisedClasses)
            ReloadList()

            ' Entries that match no item already selected are looked up on a worker thread; with
            ' none, the block is marked resolved at once and the waiting display is reset.
            If m_notRecognisedClasses.Count > 0 Then
                StartResolveClasses()
            Else
                m_resolveComplete = True
                m_unresolvedClasses = Nothing
                ResolveCompleted()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Collects the txt field of every value in the table, which must all be TypeIPC; a Nothing
    ''' table yields an empty list.
    ''' </summary>
    Private Function ArrayListFromHashtable(ByVal inHashTab As Hashtable) As ArrayList
        Dim tmpArr As New ArrayList
        Dim tmpTyp As TypeIPC

        If Not inHashTab Is Nothing Then
            For Each tmpTyp In inHashTab.Values
                tmpArr.Add(tmpTyp.txt)
            Next
        End If

        Return tmpArr
    End Function


    'Create PMS
    Protected Overrides Sub MakeGlobXML(ByVal prs As SearchArea.DownLoadCommon.Parse, ByVal pos As Integer, ByVal makeShort As Boolean)
        MakeCondXML(prs, pos, makeShort)
    End Sub

    ''' <summary>
    ''' Writes one "ipc" bracket holding a single "in" column whose attributes carry the Id lists
    ''' for each active scheme, the smart-selection flag, the first list row and the whole-family
    ''' setting.
    ''' </summary>
    Private Sub MakeCondXML(ByVal prs As SearchArea.DownLoadCommon.Parse, ByVal pos As Integer, ByVal makeShort As Boolean)
        Dim oStrIPC As String = ""
        Dim oStrECLA As String = ""
        Dim oStrICO As String = ""
        Dim oStrCPC As String = ""
        MakeIPCList(oStrIPC, oStrECLA, oStrICO, oStrCPC, makeShort, False)
        prs.xmlSrch.AddBrk(pos, "ipc")
        prs.xmlSrch.AddCol("ipc", 0, xmlSearch.compareType.xsIn)
        If containsIPC Then
            prs.xmlSrch.AddMoreAttribute("ipclsta", oStrIPC)
        End If
        If containsECLA Then
            prs.xmlSrch.AddMoreAttribute("eclalst", oStrECLA)
        End If
        If containsICO Then
            prs.xmlSrch.AddMoreAttribute("icolst", oStrICO)
        End If
        If containsCPC Then
            prs.xmlSrch.AddMoreAttribute("cpclst", oStrCPC)
        End If

        If chkSmart.Checked Then
            prs.xmlSrch.AddMoreAttribute("smartsel", "True")
        Else
            prs.xmlSrch.AddMoreAttribute("smartsel", "false")
        End If
        ' The first row is written as its key, five dollar signs and the trimmed text, so key 42
        ' with text "A23C" gives "42$$$$$A23C".
        If ipcList.Rows.Count > 0 Then
            prs.xmlSrch.AddMoreAttribute("firstitem", ipcList.Rows.ItemByIndex(0).Key.ToString & "$$$$$" & ipcList.Rows.ItemByIndex(0).Cells(0).Value.ToString.Trim)
        End If
        prs.xmlSrch.AddMoreAttribute("wholefam", IncludeWholeFamNum.ToString)

        prs.xmlSrch.CloseCol()
        prs.xmlSrch.CloseBrk()
    End Sub

    ''' <summary>
    ''' Builds one string per scheme by concatenating six-digit Ids, so Ids 42 and 1234 give
    ''' "000042001234". With makeShort, only the first item in the dictionary is written.
    ''' </summary>
    Private Sub MakeIPCList(ByRef outIpcStr As String, ByRef outEclaStr As String, ByRef outIcoStr As String, ByRef outCpcStr As String, ByVal makeShort As Boolean, ByVal inIsText As Boolean)
        Dim ipcStr As String = ""
        Dim ipcSb As New Text.StringBuilder
        Dim eclaSb As New Text.StringBuilder
        Dim icoSb As New Text.StringBuilder
        Dim cpcSb As New Text.StringBuilder
        For Each ipcItem As IPCSelect.IPCItem In selectedItems.Values
            ' Type is a flag set; one item can belong to several schemes and is then written to
            ' each list. Ids are padded to six digits, the chunks SBIPC.GetDistinctIpcLst reads.
            If (ipcItem.Type And IPCSelect.IPCItemType.IPC) = IPCSelect.IPCItemType.IPC Then
                ipcSb.Append(ipcItem.Id.ToString("D6"))
            End If
            If (ipcItem.Type And IPCSelect.IPCItemType.Ecla) = IPCSelect.IPCItemType.Ecla Then
                eclaSb.Append(ipcItem.Id.ToString("D6"))
            End If
            If (ipcItem.Type And IPCSelect.IPCItemType.Ico) = IPCSelect.IPCItemType.Ico Then
                icoSb.Append(ipcItem.Id.ToString("D6"))
            End If
            If (ipcItem.Type And IPCSelect.IPCItemType.Cpc) = IPCSelect.IPCItemType.Cpc Then
                cpcSb.Append(ipcItem.Id.ToString("D6"))
            End If

            If makeShort Then
                Exit For
            End If
        Next

        outIpcStr = ipcSb.ToString
        outEclaStr = eclaSb.ToString
        outIcoStr = icoSb.ToString
        outCpcStr = cpcSb.ToString
    End Sub

    ''' <summary>
    ''' Turns typed text into items. An entry whose short name matches an item already selected
    ''' reuses it, so typing keeps the stored item. Otherwise the entry is parsed into a key and
    ''' matched again. Anything unmatched goes to notRecognisedClasses for the background lookup.
    ''' </summary>
    Private Function ParseIpcText(ByVal text As String, ByVal notRecognisedClasses As List(Of String)) As Dictionary(Of Integer, IPCItem)
        Dim foundItems As New Dictionary(Of Integer, IPCItem)
        Dim txt As String = ipcText.Text

        'Separate Entries
        Dim arr() As String = txt.Split(ItoC(10), ItoC(13), ";", ",")
        Dim p As New IPCSelect.IPCStringParser
        For Each ipc As String In arr
            ipc = ipc.Trim
            If ipc.Length > 0 Then
                'Try to find exact match in selectedItems
                Dim item As IPCItem = SearchSelectedItems(ipc)
                'If not found try to Parse from given string
                If item Is Nothing Then
                    Dim parsedItem As IPCItem = p.CreateItemFromKey(ipc)
                    If parsedItem Is Nothing Then
                        'Class can not be extracted from txt.
                        notRecognisedClasses.Add(ipc)
                    Else
                        ' When parsing succeeds, the normalized key rather than the raw text is
                        ' queued, so the worker and the unresolved message see the parsed form.
                        Dim parsedKey As String = parsedItem.GetKey(True)
                        'Check if selected items contains the parsedKey
                        item = SearchSelectedItems(parsedKey)
                        'Class could not be resolved in db.
                        If item Is Nothing Then
                            notRecognisedClasses.Add(parsedKey)
                        End If
                    End If
                End If

                'If the id of the selected item is already in the list only use the first one.
                'e.g. IPC= A22B63/02, ECLA= A22B63/02B2, -> A22B63/02 is the same as A22B63/02B2
                If Not item Is Nothing Then
                    If Not foundItems.ContainsKey(item.Id) Then
                        foundItems.Add(item.Id, item)
                    End If
                End If

            End If
        Next
        Return foundItems
    End Function

    ''' <summary>
    ''' Converts a character code to its Char; used for the line-feed and carriage-return
    ''' separators.
    ''' </summary>
    Private Function ItoC(ByVal ascii As Long) As Char
        Return System.Convert.ToChar(ascii)
    End Function
#End Region

#Region "Open"

    Protected Overrides Sub OpenGlobal(ByVal xDoc As System.Xml.XmlDocument, ByVal isSearchTest As Boolean)
        ' The search condition node is expected as the first child of the document's root element.
        OpenSearch(xDoc.FirstChild.FirstChild, isSearchTest)
    End Sub

    Private Sub OpenSearch(ByVal parNde As XmlNode, ByVal isSearchTest As Boolean)
        Dim oStrIPC As String = ""
        Dim oStrECLA As String = ""
        Dim oStrICO As String = ""
        Dim oStrCPC As String = ""

        Try
            ' All flags and smart selection are cleared first, so only attributes present in the
            ' saved XML switch them on.
            containsIPC = False
            containsECLA = False
            containsICO = False
            containsCPC = False
            chkSmart.Checked = False


            ' "1" turns whole family on, any other value turns it off, and a missing attribute
            ' leaves the current setting.
            If Not parNde.Attributes.GetNamedItem("wholefam") Is Nothing Then
                If parNde.Attributes.GetNamedItem("wholefam").Value.Equals("1") Then
                    IncludeWholeFam = True
                Else
                    IncludeWholeFam = False
                End If
            End If

            If Not parNde.Attributes.GetNamedItem("ipclsta") Is Nothing Then
                oStrIPC = parNde.Attributes.GetNamedItem("ipclsta").Value
                containsIPC = True
            End If
            ' An "ipclstc" list is appended to the IPC Ids without setting containsIPC by itself.
            If Not parNde.Attributes.GetNamedItem("ipclstc") Is Nothing Then 'Just for compatibility
                oStrIPC &= parNde.Attributes.GetNamedItem("ipclstc").Value
            End If
            If Not parNde.Attributes.GetNamedItem("eclalst") Is Nothing Then
                oStrECLA = parNde.Attributes.GetNamedItem("eclalst").Value
                containsECLA = True
            End If
            If Not parNde.Attributes.GetNamedItem("icolst") Is Nothing Then
                oStrICO = parNde.Attributes.GetNamedItem("icolst").Value
                containsICO = True
            End If
            If Not parNde.Attributes.GetNamedItem("cpclst") Is Nothing Then
                oStrCPC = parNde.Attributes.GetNamedItem("cpclst").Value
                containsCPC = True
            End If

            ' The smartsel attribute is read without a presence check; if it is absent the
            ' exception is reported by the catch below and the flags stay as cleared above.
            If parNde.Attributes.GetNamedItem("smartsel").Value.ToLower = "true" Then  ' smartSelected 
                chkSmart.Checked = True
            End If


            Dim ipcLst As Generic.List(Of IPCSelect.IPCItem) = SBIPC.GetDistinctIpcLst(oStrIPC, oStrECLA, oStrICO, oStrCPC, isSearchTest)
            InitIPCList(ipcLst, isSearchTest)

            ipcTab.SelectTab(ipcTab.TabPages.Item("tabList"))

        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

#Region "SearchTest"
    Public Sub InitIPCList(ByVal ipcLst As Generic.List(Of IPCSelect.IPCItem))
        InitIPCList(ipcLst, False)
    End Sub

    ''' <summary>
    ''' Rebuilds the selection from a list, keeping only the first item for each Id. In search-test
    ''' mode the list rows and text are not refreshed, but the list tab is still selected.
    ''' </summary>
    Private Sub InitIPCList(ByVal selectedItems As Generic.List(Of IPCSelect.IPCItem), ByVal isSearchTest As Boolean)
        Me.selectedItems = New Dictionary(Of Integer, IPCItem)
        For Each item As IPCSelect.IPCItem In selectedItems
            If Not Me.selectedItems.ContainsKey(item.Id) Then
                Me.selectedItems.Add(item.Id, item)
            End If
        Next
        If Not isSearchTest Then
            ReloadList()
            SetIPCTextFromList()
        End If
        ipcTab.SelectTab(ipcTab.TabPages.Item("tabList"))
    End Sub
#End Region

#End Region

    Protected Overrides Sub OnLayoutPerformed()
        MyBase.OnLayoutPerformed()

        ' Guards a layout pass that happens before CreateControls has made the tab control.
        If Not ipcTab Is Nothing Then
            'Set Size of ipcTab Control to max.
            ipcTab.Width = Me.Width - 202
        End If
    End Sub

    Private Sub ipcTab_Selected(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles ipcTab.Selected
        ' Only a completed selection switches modes; every tab event hides the example text.
        If e.Action = TabControlAction.Selected Then
            If e.TabPage.Name.Equals("tabText") Then
                IPCTab_TabSelect(True)
            Else
                IPCTab_TabSelect(False)
            End If
        End If
        HideExampleText()
    End Sub

    Private Sub IPCTab_TabSelect(ByVal isTabTxt As Boolean)
        If isTabTxt = True Then
            isText = True
            chkEnableOffer.Visible = True
        Else
            isText = False
            chkEnableOffer.Visible = False
        End If


    End Sub


    Protected Overrides Sub CheckIsValid()
        ' The checks run in order: a running resolve blocks first, then unresolved classes are
        ' listed, then an empty selection gives the localized message.
        If m_resolveComplete = False Then
            Throw New Exception("Please wait until all ipc items are resolved from database.")
        End If
        If Not m_unresolvedClasses Is Nothing Then
            Throw New Exception("Classes not found:" & vbNewLine & m_unresolvedClasses)
        End If
        If selectedItems.Count = 0 Then
            Throw New Exception(LocalisationDb.GetLng(2344)) 'please select ipc, ecla, ...
        End If
    End Sub

    Public Overrides Function CheckIsEmpty() As Boolean
        If selectedItems.Count = 0 Then
            Return True
        End If
        Return False
    End Function

    'Do not visualize operator and short/full family for IPC
    Private Sub InitializeComponent()
        Me.pnlHead.SuspendLayout()
        CType(Me.dropDownOperator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkWholeFam, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlHead
        '
        Me.pnlHead.Controls.SetChildIndex(Me.chkWholeFam, 0)
        Me.pnlHead.Controls.SetChildIndex(Me.dropDownOperator, 0)
        Me.pnlHead.Controls.SetChildIndex(Me.txtTitle, 0)
        '
        'dropDownOperator
        '
        Me.dropDownOperator.Location = New System.Drawing.Point(5, 0)
        '
        'chkWholeFam
        '
        Me.chkWholeFam.Location = New System.Drawing.Point(-110, 0)
        '
        'txtTitle
        '
        Me.txtTitle.Size = New System.Drawing.Size(0, 20)
        Me.pnlHead.ResumeLayout(False)
        CType(Me.dropDownOperator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkWholeFam, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Public Overrides Sub SetFocus()
        ipcText.Focus()
    End Sub

    Private Sub ipcText_LostFocus() Handles ipcText.LostFocus
        ' The example hint reappears only when the box is left empty, so it never overlays classes
        ' the user typed.
        If ipcText.Text.Length = 0 Then
            ShowExampleText()
        End If

    End Sub

    ''' <summary>
    ''' Resets resolving before clearing, so no worker can add items afterwards. The text is
    ''' regenerated under noTextChange, so clearing does not trigger a re-parse.
    ''' </summary>
    Public Overrides Sub ClearBlock()
        AbortResolveClasses()
        m_resolveComplete = True
        m_unresolvedClasses = Nothing
        ResolveCompleted()
        selectedItems.Clear()
        ShowExampleText()
        ReloadList()
        SetIPCTextFromList()
    End Sub

    ''' <summary>
    ''' Compares case-insensitively against each item's short name and returns the first match, or
    ''' Nothing when nothing matches or the selection is empty.
    ''' </summary>
    Private Function SearchSelectedItems(ByVal s As String) As IPCItem
        s = s.ToLower
        For Each ipc As IPCItem In selectedItems.Values
            If ipc.GetShortName().ToLower = s Then
                Return ipc
            End If
        Next
        Return Nothing
    End Function

    Protected Overrides Sub onExampleTextClick()
        ipcText.Focus()
    End Sub

    Protected Overrides Sub onExampleTextDragEnter()
    End Sub

#Region "Resolve Classes"
    ''' <summary>
    ''' The worker receives the new id as its argument, so it can later detect that a newer edit or
    ''' an abort has superseded it. The orange count and wait cursor mark pending work until
    ''' ResolveCompleted.
    ''' </summary>
    Private Sub StartResolveClasses()
        m_resolveId += 1
        m_resolveComplete = False
        m_resolveClassesThread = New Threading.Thread(AddressOf ResolveClasses)
        m_resolveClassesThread.Start(m_resolveId)

        ipcText.UseWaitCursor = True
        lblCount.ForeColor = Color.Orange
    End Sub

    ''' <summary>
    ''' The thread is not stopped; bumping the id is what makes it discard its remaining results and
    ''' skip completing.
    ''' </summary>
    Private Sub AbortResolveClasses()
        m_resolveId += 1
        m_resolveClassesThread = Nothing
    End Sub

    ''' <summary>
    ''' Runs on a worker thread. Each queued entry is parsed and looked up with
    ''' IPCList.SearchOneItem. Failures are collected as unresolved text, and found items are added
    ''' on the UI thread. At the end, if still current, it records the outcome and restores the
    ''' normal display.
    ''' </summary>
    Private Sub ResolveClasses(ByVal rid As Integer)
        Try
            Dim numItems As Integer
            Dim notResolvedClasses As New Text.StringBuilder
            numItems = 0

            Dim tmpParser As New IPCSelect.IPCStringParser
            For Each notRecon As String In m_notRecognisedClasses
                Dim item As IPCItem = tmpParser.CreateItemFromKey(notRecon)
                If item Is Nothing Then
                    numItems += 1
                    notResolvedClasses.AppendLine(notRecon)
                Else

                    Dim out As IPCItem = IPCSelect.IPCList.SearchOneItem(item)
                    If out Is Nothing Then
                        numItems += 1
                        notResolvedClasses.AppendLine(notRecon)
                    Else
                        If rid = m_resolveId Then
                            ' Invoke runs the add and the row add on the UI thread and waits for it to finish.
                            ipcList.Invoke(New MethodInvoker(Sub()
                                                                 ' The id is checked again on the UI thread because
                                                                 ' an edit may have superseded this worker between
                                                                 ' the first check and the Invoke; duplicate Ids are
                                                                 ' skipped.
                                                                 If rid = m_resolveId AndAlso Not selectedItems.ContainsKey(out.Id) Then
                                                                     selectedItems.Add(out.Id, out)
                                                                     AfterClassResolved(out)
                                                                 End If
                                                             End Sub))
                        Else
                            'not active anymore
                            Return
                        End If

                    End If
                End If
            Next

            ' A superseded worker leaves m_resolveComplete and m_unresolvedClasses to the edit
            ' that replaced it.
            If rid = m_resolveId Then
                If numItems > 0 Then
                    m_unresolvedClasses = notResolvedClasses.ToString
                Else
                    m_unresolvedClasses = Nothing
                End If
                m_resolveComplete = True

                ' Cursor and label colour are control properties, so the reset is marshalled to
                ' the UI thread.
                ipcText.Invoke(New MethodInvoker(AddressOf ResolveCompleted))
            End If
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub AfterClassResolved(ByVal ipcItem As IPCItem)
        ' Appends just one row instead of calling ReloadList, so rows added by the worker appear
        ' one by one while the rest are still being looked up.
        ipcList.Rows.Add(ipcItem.Id, New Object() {ipcItem.Text}, ipcItem)
        lblCount.Visible = True
        lblCount.Text = countTextDeEn & selectedItems.Count.ToString()
    End Sub

    Private Sub ResolveCompleted()
        ipcText.UseWaitCursor = False
        lblCount.ForeColor = Color.Black
    End Sub

#End Region

#Region "implement Search"
    ''' <summary>
    ''' Fills the per-scheme Id list for each active flag. An item whose Type has several scheme
    ''' bits appears in each matching list.
    ''' </summary>
    Public Overrides Function GetSearch() As SearchBase
        Dim s As New IpcSearch
        If containsIPC Then
            GetList(s.IpcList, IPCSelect.IPCItemType.IPC)
        End If

        If containsECLA Then
            GetList(s.EclaList, IPCSelect.IPCItemType.Ecla)
        End If

        If containsICO Then
            GetList(s.IcoList, IPCSelect.IPCItemType.Ico)
        End If
        If containsCPC Then
            GetList(s.CpcList, IPCSelect.IPCItemType.Cpc)
        End If

        s.smartSel = chkSmart.Checked
        s.FullFamily = IncludeWholeFam

        Return s
    End Function

    Private Sub GetList(ByVal lst As Generic.List(Of Integer), ByVal t As IPCItemType)
        ' The target list is cleared first, so calling GetSearch again does not duplicate Ids.
        lst.Clear()
        For Each i As IPCItem In selectedItems.Values
            If ((i.Type And t) = t) Then
                lst.Add(i.Id)
            End If

        Next
    End Sub
#End Region

End Class
