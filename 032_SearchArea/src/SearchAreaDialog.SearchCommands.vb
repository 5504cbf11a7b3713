' Drives the search dialog's command side: each tab selection swaps the shared SearchManager and
' the toolbar, the block buttons add search blocks by click or drag, and the save and open menus
' go through the same manager. StartSearch builds a search object and tree from the active
' manager, copies in the result-set choices, asks before appending, and raises SearchAdvanced. The
' patent number tab skips the managers and raises SearchPatNo with a parsed number list.
' Result-set combos are filled on a background thread and marshalled back to the UI thread. Most
' handlers act on whatever SearchManager the last tab switch left in place.
Imports IxsaLix.Types
Imports Common.Diagnostics
Imports LngSelect.LocalisationDb

Imports System.Windows.Forms

Imports SyntaxHighlighting
Imports INavOptions

Partial Public Class SearchAreaDialog
    Inherits Common.Forms.SipSimpleForm

#Region "Init Dialog"

    'Search Events

    'Public variables

    'Private variables

    'Private variables for Search Managers

    'Private variables for comboboxes (result sets)

    'Tabs...

    'Save some stuff about the last active tab...

    'Private vars for PatNo-Search

#End Region


#Region "Init Controls / Search Managers / Command Buttons "

    'Handles the changing of tabpages (not the initial one)
    Public Sub tabCtrl_Selecting() Handles tabCtrlSearch.Selecting

        ''Set the search manager that is used..
        If tabCtrlSearch.SelectedTab.Name = "tabAdvSearch" Then

            ' The advanced tab gets its own manager, and every block button and save command below
            ' acts on whichever manager is assigned here.
            SearchManager = searchMngrAdv

            btnFindInResult.Visible = (True)
            btnTools.Visible = (True)
            btnSave.Visible = (True)
            btnSaveAs.Visible = (True)
            btnOpenSearch.Visible = (True)
            btnSimple2Adv.Visible = (False)
            Panel8.Visible = (True)
            activeTab = 1

        ElseIf tabCtrlSearch.SelectedTab.Name = "tabSimpleSearch" Then

            ' The manager must be switched before InitSimpleSearch runs, because that method adds
            ' its blocks to SearchManager, not to searchMngrSimple directly.
            SearchManager = searchMngrSimple
            ' The simpleSearchInit flag makes the fixed block set be added only once, however
            ' often the tab is reselected.
            If Not simpleSearchInit Then InitSimpleSearch()

            btnFindInResult.Visible = (False)
            btnTools.Visible = (False)
            btnSave.Visible = (False)
            btnSaveAs.Visible = (False)
            btnOpenSearch.Visible = (False)
            btnSimple2Adv.Visible = (True)
            Panel8.Visible = (False)
            activeTab = 2

        ElseIf tabCtrlSearch.SelectedTab.Name = "tabPatNoSearch" Then

            ' SearchManager is left unchanged on this tab, so it still points to the manager of
            ' the previously selected tab.
            If Not patNoSrchInit Then InitPatNoSearch()

            btnFindInResult.Visible = (False)
            btnTools.Visible = (False)
            btnSave.Visible = (False)
            btnSaveAs.Visible = (False)
            btnOpenSearch.Visible = (False)
            btnSimple2Adv.Visible = (False)
            Panel8.Visible = (False)
            ' activeTab takes 1, 2 or 3 for the advanced, simple and patent number tabs. No value
            ' is set when the tab name matches none of the three.
            activeTab = 3

        End If

        ' lastActiveTab is updated even when no branch matched.
        lastActiveTab = tabCtrlSearch.SelectedTab

    End Sub

    Private Sub tabCtrlSearch_SelectedIndexChanged() Handles tabCtrlSearch.SelectedIndexChanged
        InitCBxShowOnStart()
    End Sub

    'Handles the initials adding of searchblocks 
    '(SimpleSearch)
    Private Sub InitSimpleSearch()

        ' The order of these calls sets the order of the blocks in the simple form.
        SearchManager.AddSearchBlock(SearchBlockType.SimplePhrase)
        SearchManager.AddSearchBlock(SearchBlockType.SimpleApplicant)
        SearchManager.AddSearchBlock(SearchBlockType.SimpleInventor)
        SearchManager.AddSearchBlock(SearchBlockType.SimpleIPC)
        SearchManager.AddSearchBlock(SearchBlockType.SimplePeriod)
        SearchManager.AddSearchBlock(SearchBlockType.SimpleCountryCode)
        SearchManager.AddSearchBlock(SearchBlockType.SimplePublicSegment)

        simpleSearchInit = True

    End Sub


    Private Sub btnPatentunit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPatentunit.Click
        ' Each block button has two paths: a click appends a block of the matching type through
        ' the active manager, and a drag (PreDragDrop) replaces the drag payload with a newly
        ' built block of the matching class.
        SearchManager.AddSearchBlock(SearchBlockType.Patentunit)
    End Sub

    Private Sub btnPhrase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPhrase.Click
        SearchManager.AddSearchBlock(SearchBlockType.Phrase)
    End Sub

    Private Sub btnPhrase_PreDragDrop(ByRef data As Object, ByRef allowedEffects As DragDropEffects) Handles btnPhrase.PreDragDrop
        ' The data parameter is ByRef, so assigning it swaps the payload the button will drag.
        data = Me.GetDragData(GetType(SbPhrase))
    End Sub

    Private Sub btnPeriod_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPeriod.Click
        SearchManager.AddSearchBlock(SearchBlockType.Period)
    End Sub

    Private Sub btnPeriod_PreDragDrop(ByRef data As Object, ByRef allowedEffects As DragDropEffects) Handles btnPeriod.PreDragDrop
        data = Me.GetDragData(GetType(SbPeriod))
    End Sub

    Private Sub btnApplicant_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApplicant.Click
        SearchManager.AddSearchBlock(SearchBlockType.Applicant)
    End Sub

    Private Sub btnApplicant_PreDragDrop(ByRef data As Object, ByRef allowedEffects As DragDropEffects) Handles btnApplicant.PreDragDrop
        data = Me.GetDragData(GetType(SbApplicant))
    End Sub

    Private Sub btnInventor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInventor.Click
        SearchManager.AddSearchBlock(SearchBlockType.Inventor)
    End Sub

    Private Sub btnInventor_PreDragDrop(ByRef data As Object, ByRef allowedEffects As DragDropEffects) Handles btnInventor.PreDragDrop
        data = Me.GetDragData(GetType(SbInventor))
    End Sub

    Private Sub btnCountry_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCountry.Click
        SearchManager.AddSearchBlock(SearchBlockType.CountryCode)
    End Sub

    Private Sub btnCountry_PreDragDrop(ByRef data As Object, ByRef allowedEffects As DragDropEffects) Handles btnCountry.PreDragDrop
        data = Me.GetDragData(GetType(SbCountry))
    End Sub

    Private Sub btnLegStat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLegStat.Click
        SearchManager.AddSearchBlock(SearchBlockType.LegalStat)
    End Sub

    Private Sub btnLegStat_PreDragDrop(ByRef data As Object, ByRef allowedEffects As DragDropEffects) Handles btnLegStat.PreDragDrop
        data = Me.GetDragData(GetType(SbLegalStatus))
    End Sub

    Private Sub btnKindOfDoc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnKindOfDoc.Click
        SearchManager.AddSearchBlock(SearchBlockType.KindOfDoc)
    End Sub

    Private Sub btnKindOfDoc_PreDragDrop(ByRef data As Object, ByRef allowedEffects As DragDropEffects) Handles btnKindOfDoc.PreDragDrop
        data = Me.GetDragData(GetType(SbKindOfDoc))
    End Sub

    Private Sub btnIPC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnIPC.Click
        SearchManager.AddSearchBlock(SearchBlockType.IPC)
    End Sub

    Private Sub btnIPC_PreDragDrop(ByRef data As Object, ByRef allowedEffects As DragDropEffects) Handles btnIPC.PreDragDrop
        data = Me.GetDragData(GetType(SbIPC))
    End Sub

    Private Sub btnResultSet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnResultSet.Click
        SearchManager.AddSearchBlock(SearchBlockType.ResultSet)
    End Sub

    Private Sub btnResultSet_PreDragDrop(ByRef data As Object, ByRef allowedEffects As DragDropEffects) Handles btnResultSet.PreDragDrop
        data = Me.GetDragData(GetType(SbResultSet))
    End Sub

    Private Sub btnPublicSegment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPublicSegment.Click
        SearchManager.AddSearchBlock(SearchBlockType.PublicSegment)
    End Sub

    Private Sub btnPublicSegment_PreDragDrop(ByRef data As Object, ByRef allowedEffects As DragDropEffects) Handles btnPublicSegment.PreDragDrop
        data = Me.GetDragData(GetType(SbPublicSegment))
    End Sub

    Private Sub btnLegStatEval_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLegStatEval.Click
        SearchManager.AddSearchBlock(SearchBlockType.LegalStatEval)
    End Sub

    Private Sub btnLegStatEval_PreDragDrop(ByRef data As Object, ByRef allowedEffects As DragDropEffects) Handles btnLegStatEval.PreDragDrop
        data = Me.GetDragData(GetType(SbLegalStatusEval))
    End Sub

    Private Sub btnFamCmt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFamCmt.Click
        SearchManager.AddSearchBlock(SearchBlockType.FamComment)
    End Sub

    Private Sub btnFamCmt_PreDragDrop(ByRef data As Object, ByRef allowedEffects As DragDropEffects) Handles btnFamCmt.PreDragDrop
        data = Me.GetDragData(GetType(SbFamComment))
    End Sub

    Private Sub btnDocCmt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDocCmt.Click
        SearchManager.AddSearchBlock(SearchBlockType.DocComment)
    End Sub

    Private Sub btnAddFldPub_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddFldPub.Click
        SearchManager.AddSearchBlock(SearchBlockType.AddFldPub)
    End Sub

    Private Sub btnDocCmt_PreDragDrop(ByRef data As Object, ByRef allowedEffects As DragDropEffects) Handles btnDocCmt.PreDragDrop
        data = Me.GetDragData(GetType(SbDocComment))
    End Sub

    Private Sub btnAddFldPub_PreDragDrop(ByRef data As Object, ByRef allowedEffects As DragDropEffects) Handles btnAddFldPub.PreDragDrop
        data = Me.GetDragData(GetType(SbAddFieldPub))
    End Sub

    Private Sub btnNewCont_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNewCont.Click
        ' A container can be added by click, like the other blocks.
        SearchManager.AddSearchBlock(SearchBlockType.Container)
    End Sub

    Private Sub btnNewCont_PreDragDrop(ByRef data As Object, ByRef allowedEffects As DragDropEffects) Handles btnNewCont.PreDragDrop
        ' A container is built by hand rather than through GetDragData, and it gets a dummy panel
        ' in place of an InitBlock call.
        Dim cont As New ContFinal()
        cont.AddDummyPanel()
        data = New DataObject()
        ' It uses the same "block" key that GetDragData uses, so drop targets read containers and
        ' ordinary blocks the same way.
        data.SetData("block", cont)
    End Sub

    Private Sub btnAddSavedSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddSavedSearch.Click
        SearchManager.AddSearchBlock(SearchBlockType.SavedSearch)
    End Sub

    Private Sub btnOpenSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOpenSearch.Click
        ' A plain click on the button opens the search that is currently selected in its
        ' drop-down.
        SearchManager.OpenSearch(btnOpenSearch.SelectedKey, False)
    End Sub

    Private Sub btnOpenSearch_ItemSelected(ByVal sender As Object, ByVal key As Long) Handles btnOpenSearch.ItemSelected
        ' initDone keeps these handlers inert while the menus are filled during setup, so
        ' programmatic selection does not open or save anything.
        If initDone Then
            btnOpenSearch.CloseDropDown()
            ' The Save As menu is moved to the same key, so a later save goes to the search that
            ' was just opened.
            btnSaveAs.SelectItem(btnSaveAs.Items(key.ToString), False)
            SearchManager.OpenSearch(key, False)
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            'First time must we open "save as" searc menu
            If SearchManager.ActiveSearchObject Is Nothing Then
                ' With no active search object yet, a plain save turns into Save As so a target
                ' can be picked. Exit Sub stops the plain save from also running.
                Me.btnSaveAs_Click(sender, e)
                Exit Sub
            End If

            ' False means the current search object is overwritten, while the Save As paths pass
            ' True and a key.
            SearchManager.SaveSearch(False)
        Catch ex As Exception
            ' Failures are logged and shown, and the dialog stays open.
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveAs.Click
        Try
            SearchManager.SaveSearch(True, btnSaveAs.SelectedKey)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnSaveAs_ItemSelected(ByVal sender As Object, ByVal key As Long) Handles btnSaveAs.ItemSelected
        Try
            If initDone Then
                btnSaveAs.CloseDropDown()
                ' This mirrors btnOpenSearch_ItemSelected: the open menu follows the chosen save
                ' target.
                btnOpenSearch.SelectItem(btnOpenSearch.Items(key.ToString), False)
                SearchManager.SaveSearch(True, key)
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' Clear acts per tab: on the patent number tab only the inputs of the visible inner page
        ' are cleared, and on the other tabs the manager's own clear is called.
        If tabCtrlSearch.SelectedTab.Name = "tabPatNoSearch" Then 'Application No Search

            If TabControl1.SelectedTab Is TabPage1 Then
                'PatNo
                txtPatNo.Clear()
            Else
                'AppNo
                txtCC.Clear()
                txtDocNo.Clear()
            End If

        ElseIf tabCtrlSearch.SelectedTab.Name = "tabSimpleSearch" Then
            SearchManager.ClearSimpleSearch()
        Else
            SearchManager.ClearSearch()
        End If

    End Sub

#End Region
    ''' <summary>
    ''' The block is stored under the "block" key, which is the format every PreDragDrop handler
    ''' hands to the drag.
    ''' </summary>
    Private Function GetDragData(ByVal inType As Type) As DataObject
        Dim data As New DataObject()
        data.SetData("block", GetBlock(inType))
        Return data
    End Function
    Private Function GetBlock(ByVal inType As Type) As BaseSearchBlock
        ' inType must have a public parameterless constructor and derive from BaseSearchBlock, or
        ' the conversion fails at run time.
        Dim block As BaseSearchBlock = Activator.CreateInstance(inType)
        ' Blocks are initialised here, before they are dropped anywhere.
        block.InitBlock()
        Return block
    End Function



    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExit.Click
        ' The dialog is hidden, not closed, so the caller can read IsOk and reuse the form. False
        ' marks a cancel.
        IsOk = False
        Me.Hide()
    End Sub

    Private Sub btnFindInResult_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFindInResult.Click
        ' Search in result runs the same path as a normal search, but with SearchInResult set to
        ' True.
        StartSearch(True)
    End Sub

    Private Sub btnStartSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStartSearch.Click
        StartSearch(False)
    End Sub

    Public Function GetSearchTree() As SearchBase
        Dim search As SearchBase = Nothing

        ' The patent number tab has no search tree, so callers must check the tab first.
        ' StartSearch branches to StartPatNoSearch before this is reached.
        If Me.tabCtrlSearch.SelectedTab.Name = "tabPatNoSearch" Then
            '- Special Search 
            Throw New InvalidOperationException()
        End If

        search = SearchManager.GetSearch

        ' When public segment search is on, the tree becomes an AND node. The manager's search is
        ' on the left and a SearchInNetworkSearch is on the right, so results must satisfy both.
        If Me.btnPubSgtSrch.Checked Then
            Dim Operator1 As New SearchOperator
            Operator1.Type = SearchOperator.SearchOperatorType.andoperator
            Operator1.Search1 = search
            Operator1.Search2 = New SearchInNetworkSearch
            search = Operator1
        End If

        Return search

    End Function


    ''' <summary>
    ''' Starts Nat. Search
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub StartSearch(ByVal inSrchInRes As Boolean)

        ' StartSearch proceeds in order: patent number branch, object creation, recursion check,
        ' preferences, append confirmation, full-text terms, tree, event. Any early exit leaves
        ' the dialog open.
        Try
            If Me.tabCtrlSearch.SelectedTab.Name = "tabPatNoSearch" Then
                '- Special Search 
                StartPatNoSearch()
                Exit Sub
            End If


            'Get search object
            Dim sObj As IxsaLix.Types.Search.Object = SearchManager.GetSearchObject()

            If sObj Is Nothing Then
                ' True selects the empty-search message, not the general failure message.
                ShowFailMessage(True)
                Exit Sub
            End If

            'Recursive search
            If SearchManager.CheckForRecursiveSearch(sObj) Then
                SearchManager.ShowRecursiveSearchMessage()
                ' The thrown exception is caught by the general handler below, so after the
                ' recursion message the user also gets the failure message, and IsOk becomes
                ' False.
                Throw New Exception(GetLng(2332))
            End If

            'Get Prefs
            sObj.searchInPublicSegments = Me.btnPubSgtSrch.Checked
            ' AppendResId and SaveResId return -29 when nothing numeric is selected, which
            ' MakeSureAppendResSet treats as no result set.
            sObj.appendResultId = Me.AppendResId
            sObj.saveResultId = Me.SaveResId
            sObj.saveResultName = GetResultName()

            'SearchObj: Add + append only if objects exists
            If MakeSureAppendResSet(sObj) = False Then Exit Sub

            ' Full-text terms are taken from the finished search object, so they include the
            ' preferences set above.
            Me.FullTextTerms = FullTextParser.GetFullTextTerms(sObj)

            Me.SearchObject = sObj
            Me.SearchInResult = inSrchInRes

            ' The tree is built after SearchObject is set, and both go out with the event, so
            ' handlers get the object and its matching tree.
            Dim search As SearchBase = GetSearchTree()
            RaiseEvent SearchAdvanced(sObj, search, Me.SearchInResult, Me.FullTextTerms)

            ' IsOk is set only after the event handlers return. If a handler throws, the catch
            ' blocks below set it back to False.
            Me.IsOk = True
            Me.Hide()

        Catch ex As BlockException
            ' A BlockException carries the block at fault, so its message is shown as a tooltip on
            ' that block and not in a dialog.
            ErrorReporting.ReportError(ex)
            SearchManager.ShowErrorToolTip(ex.ErrorBlock, ex.Message)
            IsOk = False
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            ShowFailMessage(False)
            IsOk = False
        End Try

    End Sub

    Private Function MakeSureAppendResSet(ByVal sObj As IxsaLix.Types.Search.Object) As Boolean

        ' A prompt appears only when either id is positive. With the default -29 in both, the
        ' method returns True with no question.
        If sObj.appendResultId > 0 Or sObj.saveResultId > 0 Then
            'Are you really append the search result on an existing result set?
            Dim ResultBox As New Common.Forms.DialogBox
            ResultBox.ShowYesNo("Do you really want to append search to a result set", "Append search result on result set?", ResultBox.Images.Question)
            ' Any answer other than Yes, including closing the box, cancels the search.
            If ResultBox.ClickedButton Is ResultBox.Buttons.Yes Then
                Return True
            End If
            Return False
        Else
            Return True
        End If

    End Function

    Private Sub StartPatNoSearch()

        Dim _patNo As PatentNumberParser.typePatNo
        ' TabPage1 is the patent number page, where free text is parsed into a list. Any other
        ' page is the country code plus application number form.
        If TabControl1.SelectedTab Is TabPage1 Then

            '- Patent No
            patNoLst = PatentNumberParser.GetPatNoList(Me.txtPatNo.Text)
            ' patNoSearchOptions is Nothing for a patent number search, and only the application
            ' form sets it.
            patNoSearchOptions = Nothing

        Else

            '- Application No
            Dim searchWhere As PatSearchOption
            ' With both boxes ticked or neither ticked, the search covers all, so an empty
            ' selection never yields an empty search scope.
            If cBxPatNo.Checked And cBxAppNo.Checked Then
                searchWhere = PatSearchOption.all
            ElseIf cBxAppNo.Checked Then
                searchWhere = PatSearchOption.appNo
            ElseIf cBxPatNo.Checked Then
                searchWhere = PatSearchOption.patNo
            Else
                searchWhere = PatSearchOption.all
            End If
            ' The option is saved before the inputs are checked, so it is kept even when
            ' validation fails below. InitPatNoSearch reads it back.
            SimpleInterface.Default.OptionInt("PatentNumberSearchOptions") = searchWhere

            'Parse App No
            patNoLst.Clear()
            _patNo.cc = Me.txtCC.Text
            _patNo.docNo = Me.txtDocNo.Text
            _patNo.kd = ""

            If _patNo.cc.Trim.Length = 0 Then
                MsgBox("Please enter Country Code")
                Exit Sub
            ElseIf _patNo.docNo.Trim.Length < 4 Then
                MsgBox("Application Number is to short")
                Exit Sub
            End If

            Me.patNoSearchOptions = searchWhere
            patNoLst.Add(_patNo)
        End If

        ' An empty parsed list raises no event, but the dialog still hides.
        If patNoLst.Count > 0 Then
            RaiseEvent SearchPatNo(patNoLst, patNoSearchOptions)
        End If

        Me.Hide()
    End Sub

    Private Sub InitPatNoSearch()
        ' The patNoSrchInit flag makes the label and checkbox setup run once per dialog instance.
        If Not patNoSrchInit Then
            patNoSrchInit = True
            ' The localised label is adjusted by joining " Nummer" into "nummer" and removing
            ' colons, and then an input example with wildcards is appended.
            Dim tmp As String = GetLng(2293).Replace(" Nummer", "nummer")
            tmp = tmp.Replace(":", "")
            Me.lblDoc.Text = tmp & " (e.g.: '2005?2345*')"

            'Set Option
            Dim searvhOptions As Integer = SimpleInterface.Default.OptionInt("PatentNumberSearchOptions")
            ' Stored value 0 or 3 ticks both boxes, 1 ticks only the patent number box, and 2
            ' ticks only the application number box. Any other value leaves both boxes as they
            ' are.
            If searvhOptions = 0 Or searvhOptions = 3 Then
                cBxAppNo.Checked = True
                cBxPatNo.Checked = True
            ElseIf searvhOptions = 1 Then
                cBxPatNo.Checked = True
            ElseIf searvhOptions = 2 Then
                cBxAppNo.Checked = True
            End If
        End If
    End Sub


    Private Function IsAllEmpty(ByVal srchObj As IxsaLix.Types.Search.Object) As Boolean
        Dim empty As Boolean = True
        ' The fields collection is indexed from 1. A search object with no fields counts as empty,
        ' and the loop stops at the first field with a non-empty condition.
        For I As Integer = 1 To srchObj.fields.Count
            If Not srchObj.fields(I).xmlCond = "" Then
                empty = False
                Exit For
            End If
        Next

        Return empty

    End Function

#Region "Save Window Pref"

    Public Property SaveResName() As String
        Get
            ' The getter does not read back btnSaveResSet.Text. It returns GetResultName, which is
            ' built from the selected item.
            Return Me.GetResultName
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            ' A null or blank value is ignored, so the current text is never cleared through this
            ' setter.
            If Value.Trim.Length = 0 Then Exit Property
            Me.btnSaveResSet.Text = Value
        End Set
    End Property


#End Region

    Public Property AppendResId() As Long
        Get
            If IsNumeric(Me.btnAppendResSet.SelectedKey) Then
                ' A non-numeric key, such as when nothing is selected, gives -29, so callers
                ' always get a number.
                Return Convert.ToInt32(Me.btnAppendResSet.SelectedKey)
            End If
            Return -29
        End Get
        Set(ByVal Value As Long)
            ' An unknown id is looked up in the global result sets. A missing set makes -29 the
            ' selection, and a found set gets a fresh item built from its current name and is then
            ' selected.
            If Me.btnAppendResSet.ContainsKey(Value.ToString) Then
                Me.btnAppendResSet.SelectedKey = Value.ToString
            Else
                If Glob.ResultSet(Value) Is Nothing Then
                    Me.btnAppendResSet.SelectedKey = "-29"
                Else
                    ' Any item with this key is removed before the add, so the combo never holds
                    ' two items for one id.
                    Me.btnAppendResSet.Items.RemoveByKey(Value.ToString)
                    Me.btnAppendResSet.Items.Add(MakeNewItem(Value, Glob.ResultSet(Value).Name))
                    Me.btnAppendResSet.SelectedKey = Value.ToString
                End If
            End If
        End Set
    End Property

    Public Property SaveResId() As Long
        Get
            If IsNumeric(Me.btnSaveResSet.SelectedKey) Then
                Return Convert.ToInt32(Me.btnSaveResSet.SelectedKey)
            End If
            Return -29
        End Get
        Set(ByVal Value As Long)
            ' This works like AppendResId but on the save combo.
            If Me.btnSaveResSet.ContainsKey(Value.ToString) Then
                Me.btnSaveResSet.SelectedKey = Value.ToString
            Else
                If Glob.ResultSet(Value) Is Nothing Then
                    Me.btnSaveResSet.SelectedKey = "-29"
                Else
                    Me.btnSaveResSet.Items.RemoveByKey(Value.ToString)
                    Me.btnSaveResSet.Items.Add(MakeNewItem(Value, Glob.ResultSet(Value).Name))
                    Me.btnSaveResSet.SelectedKey = Value.ToString
                End If
            End If
        End Set
    End Property

    Public Property DateBehind() As Boolean
        Get
            ' The getter returns False, so GetResultName never takes its date branch.
            Return False
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property
#Region "GetNewResultSetName"

    Private Sub ShowFailMessage(ByVal isEmpty As Boolean)
        Dim db As New Common.Forms.DialogBox
        If isEmpty Then
            db.ShowOk(GetLng(2334), "SIP", db.Images.Warning)
        Else
            db.ShowOk(GetLng(2335), "SIP", db.Images.Warning)
        End If
        ' Both messages leave IsOk False, so a caller checking IsOk sees a failed start.
        Me.IsOk = False
    End Sub

    Private Function GetResultName() As String
        ' The name comes from the selected item of the save combo, trimmed.
        Dim name As String = btnSaveResSet.SelectedItem.Trim
        If Me.DateBehind Then
            ' 19 characters are cut when the name ends in a date. For example, a 25-character name
            ' whose last 19 characters parse as a date keeps its first 6 characters, and the
            ' current time is then appended after a space.
            If Me.StringEndsWithDate(name) Then name = name.Substring(0, name.Length - 19)
            name = name.Trim & " " & System.DateTime.Now.ToString
        End If

        Return name
    End Function

    Private Function StringEndsWithDate(ByVal inString As String) As Boolean
        Dim endsWithDate As Boolean = False
        inString = inString.Trim
        ' The string must be longer than 19 characters, so a string that is only a date does not
        ' count. The check relies on IsDate, which follows the current culture.
        If inString.Length > 19 Then
            Dim val As String = Strings.Right(inString, 19)
            If IsDate(val) Then endsWithDate = True
        End If
        Return endsWithDate
    End Function

#End Region

    Public Sub SetTitle(Optional ByVal inSearchName As String = "")
        ' Nothing and blank names both give the plain title, so callers can pass no name to reset
        ' it.
        If inSearchName Is Nothing Then
            Me.Text = "Search4ip"
        ElseIf inSearchName.Trim.Length = 0 Then
            Me.Text = "Search4ip"
        Else
            Me.Text = "Search4ip - Active Search: " & inSearchName
        End If
    End Sub

#Region "Result Sets (Combos)"

    Private Sub btnSaveResSet_ItemSelected(ByVal sender As Object, ByVal key As Long) Handles btnSaveResSet.ItemSelected
        Dim mItem As New ToolStripMenuItem
        Dim resName As String = ""

        'Create new Resultlist
        If Me.noDropDownItemSelect = False AndAlso key = -59 Then

            resName = GetNewResultSetName()
            If Not String.IsNullOrEmpty(resName) Then
                ' The new name goes into the -99 item. The -59 entry is written again as "<new>"
                ' so it stays available for later, and -99 is then selected.
                Me.SetSaveListItem(-99, resName)
                Me.SetSaveListItem(-59, "<new>")
                Me.btnSaveResSet.SelectedKey = "-99"
            End If
        End If

        ' The tooltip mirrors the text so that long names stay readable.
        btnSaveResSet.ToolTip = btnSaveResSet.Text

    End Sub


    Private Sub btnAppendResSet_ItemSelected(ByVal sender As Object, ByVal key As Long) Handles btnAppendResSet.ItemSelected
        btnAppendResSet.ToolTip = btnAppendResSet.Text
    End Sub

    Private Function GetNewResultSetName() As String
        Dim dlgResultName As New Common.Forms.DialogBox
        Dim returnName As String = Nothing

        dlgResultName.ShowInput(GetLng(2309), "Create new result set")
        If dlgResultName.ClickedButton Is dlgResultName.Buttons.OK Then
            ' Nothing comes back unless OK is clicked, and the caller treats Nothing and empty
            ' alike.
            returnName = dlgResultName.Items.Input.Text.Trim
        End If

        Return returnName

    End Function

    Private Sub InitResultList()
        Dim th1 As New System.Threading.Thread(AddressOf THREAD_InitResultList)
        ' The loader runs on a separate STA thread, so the form does not block while result sets
        ' load.
        th1.SetApartmentState(Threading.ApartmentState.STA)
        th1.Start()
    End Sub

    Private Sub THREAD_InitResultList()
        ' The 500 ms pause comes before loading, giving the form time to be created, so that
        ' SetResultSetItems can marshal back through Invoke.
        System.Threading.Thread.Sleep(500)
        Try
            Glob.ResultSet.Init()
            ' Blocks that refer to result sets are refreshed before the combos are filled. Errors
            ' are only logged, leaving the combos as they were.
            SearchManager.UpdateResultSetBlocks()
            SetResultSetItems()
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub SetResultSetItems()
        ' Invoke is used only when the handle exists and the caller is on another thread.
        ' Otherwise the items are set directly on the current thread.
        If Me.IsHandleCreated And Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf INVOKE_SetResultSetItems))
        Else
            INVOKE_SetResultSetItems()
        End If
    End Sub

#End Region


End Class
