' Wraps the top ContFinal, which holds the search's tree of blocks and nested containers, and
' forwards open, save, report, error and refresh calls to it. It also tracks the active container
' that new blocks go into. The constructor makes the top container the active one, a WasSetActive
' event from it swaps in the sender, and ClearSearch points it back at the top. Adding a block
' always follows the same order: create it, initialise it, add it to a container, apply that
' container's block settings, and only then load the block's data. Several properties read and
' write shared state on SearchAreaDialog.Default, and drag events from enabled blocks are passed
' to one SearchBlockDragDrop.
Imports SearchArea.ContFinal

Public Class MainSearchManager
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below receive this object's events; assigning a
    ''' different container moves all of those handlers to it.
    ''' </summary>
    Private WithEvents meTopContainer As ContFinal = Nothing
    ''' <summary>
    ''' Starts as the top container, changes when a container raises WasSetActive and is the top
    ''' container again when the search is cleared.
    ''' </summary>
    Private meActiveContainer As ContFinal = Nothing 'active Container to add blocks
    ''' <summary>
    ''' Created once per manager, so all four drag handlers share the same drag-and-drop state.
    ''' </summary>
    Private dragDropManager As New SearchBlockDragDrop

    ''' <summary>
    ''' Configures the given container as a headerless, borderless top level with a 4-pixel child
    ''' margin on the left, right and bottom, and no top margin.
    ''' </summary>
    Public Sub New(ByVal inTopContainer As ContFinal)
        meTopContainer = inTopContainer
        meTopContainer.isTopContainer = True
        meTopContainer.ShowHeader = False
        meTopContainer.ShowBorderLines = False
        meTopContainer.ChildMargin = New Windows.Forms.Padding(4, 0, 4, 4)

        ' The dummy panel is removed before it is added, so the result does not depend on whether
        ' the container passed in already had one.
        meTopContainer.RemoveDummyPanel()
        meTopContainer.AddDummyPanel()

        'initiate meActiveContainer
        meActiveContainer = meTopContainer
    End Sub

    Public ReadOnly Property TopContainer() As ContFinal
        Get
            Return meTopContainer
        End Get
    End Property

    Public Sub ShowErrorToolTip(ByVal errorBlock As BaseBlock, ByVal errorMessage As String)
        meTopContainer.ShowErrorToolTip(errorBlock, errorMessage)
    End Sub

    Public Function GetSearchObject() As IxsaLix.Types.Search.Object
        Return meTopContainer.GetSearchObject(False)
    End Function

    Public Function GetSearch() As SearchBase
        Return meTopContainer.GetSearch()
    End Function

    Public Sub ShowRecursiveSearchMessage()
        meTopContainer.ShowRecursivSearchMessage()
    End Sub

    Public Function CheckForRecursiveSearch(ByVal sObj As IxsaLix.Types.Search.Object) As Boolean
        Return meTopContainer.CheckForRecursiveSearch(sObj, Nothing)
    End Function

    Public Sub OpenSearch(ByVal location As IxsaLix.Types.Search.Location, ByVal bShowLocation As Boolean)
        meTopContainer.OpenSearch(location, bShowLocation)
    End Sub

    ''' <summary>
    ''' A Nothing argument does nothing. Otherwise the object is marked valid first and then opened
    ''' on the container's UI thread; Invoke blocks the caller until the open has finished.
    ''' </summary>
    Public Sub OpenSearch(ByVal inSObj As IxsaLix.Types.Search.Object)
        If inSObj Is Nothing Then Exit Sub
        SearchIO.SetSearchObjectValid(inSObj)
        If meTopContainer.InvokeRequired Then
            meTopContainer.Invoke(New MethodInvoker(Sub() meTopContainer.OpenFromSearchObj(inSObj, False, False)))
        Else
            meTopContainer.OpenFromSearchObj(inSObj, False, False)
        End If
    End Sub

    ''' <summary>
    ''' This and the next three properties hold no state of their own: they read and write
    ''' SearchAreaDialog.Default, so every manager sees the same values.
    ''' </summary>
    Public Property SaveResName() As String
        Get
            Return SearchAreaDialog.Default.SaveResName
        End Get
        Set(ByVal value As String)
            SearchAreaDialog.Default.SaveResName = value
        End Set
    End Property

    Public Property AppendResId() As Long
        Get
            Return SearchAreaDialog.Default.AppendResId
        End Get
        Set(ByVal value As Long)
            SearchAreaDialog.Default.AppendResId = value
        End Set
    End Property

    Public Property SaveResId() As Long
        Get
            Return SearchAreaDialog.Default.SaveResId
        End Get
        Set(ByVal value As Long)
            SearchAreaDialog.Default.SaveResId = value
        End Set
    End Property

    Public Property DateBehind() As Boolean
        Get
            Return SearchAreaDialog.Default.DateBehind
        End Get
        Set(ByVal value As Boolean)
            SearchAreaDialog.Default.DateBehind = value
        End Set
    End Property

    ''' <summary>
    ''' Reads from the active container, whereas GetActiveSearchObject reads from the top container;
    ''' the two differ once a nested container has been made active.
    ''' </summary>
    Public ReadOnly Property ActiveSearchObject() As IxsaLix.Types.Search.Object
        Get
            Return meActiveContainer.ActiveSearchObject
        End Get
    End Property

    Public Sub SaveSearch(ByVal makeNew As Boolean)
        meTopContainer.Save(makeNew)
    End Sub

    Public Sub SaveSearch(ByVal makeNew As Boolean, ByVal location As IxsaLix.Types.Search.Location)
        meTopContainer.Save(makeNew, False, location)
    End Sub

    Public Function GetActiveSearchObject() As IxsaLix.Types.Search.Object
        Return meTopContainer.ActiveSearchObject
    End Function

    ''' <summary>
    ''' Holds the block as Object, so calls such as AddDummyPanel, InitBlock and SetFocus are
    ''' late-bound. The new block goes into the active container, not the top one. An enum value
    ''' with no Case leaves it Nothing and ends in InvalidOperationException.
    ''' </summary>
    Public Sub AddSearchBlock(ByVal searchType As SearchBlockType)
        Dim rtnBlock As Object = Nothing
        Select Case searchType
            Case SearchBlockType.Applicant
                rtnBlock = New SBApplicant
            Case SearchBlockType.CountryCode
                rtnBlock = New SBCountry
            Case SearchBlockType.Inventor
                rtnBlock = New SBInventor
            Case SearchBlockType.IPC
                rtnBlock = New SBIPC
            Case SearchBlockType.KindOfDoc
                rtnBlock = New SBKindOfDoc
            Case SearchBlockType.LegalStat
                rtnBlock = New SBLegalStatus
            Case SearchBlockType.LegalStatEval
                rtnBlock = New SBLegalStatusEval
            Case SearchBlockType.Period
                rtnBlock = New SBPeriod
            Case SearchBlockType.Phrase
                rtnBlock = New SBPhrase
            Case SearchBlockType.PublicSegment
                rtnBlock = New SBPublicSegment
            Case SearchBlockType.ResultSet
                rtnBlock = New SBResultSet
            Case SearchBlockType.FamComment
                rtnBlock = New SBFamComment
            Case SearchBlockType.DocComment
                rtnBlock = New SBDocComment
            Case SearchBlockType.AddFldPub
                rtnBlock = New SbAddFieldPub
            Case SearchBlockType.Patentunit
                rtnBlock = New SBpatentunit
            Case SearchBlockType.SavedSearch
                ' A saved-search block is a new container that immediately opens a search from the
                ' Database location.
                rtnBlock = New ContFinal
                DirectCast(rtnBlock, ContFinal).OpenSearch(IxsaLix.Types.Search.Location.Database, False)
            Case SearchBlockType.Container
                rtnBlock = New ContFinal
                rtnBlock.AddDummyPanel()
            Case SearchBlockType.SimpleApplicant
                rtnBlock = New SSBApplicant
            Case SearchBlockType.SimpleCountryCode
                rtnBlock = New SSBCountry
            Case SearchBlockType.SimpleIPC
                rtnBlock = New SSBIPC
            Case SearchBlockType.SimplePeriod
                rtnBlock = New SSBPeriod
            Case SearchBlockType.SimplePhrase
                rtnBlock = New SSBPhrase
            Case SearchBlockType.SimplePublicSegment
                rtnBlock = New SSBPublicSegment
            Case SearchBlockType.SimpleInventor
                rtnBlock = New SSBInventor
        End Select
        If rtnBlock IsNot Nothing Then
            ' Only BaseSearchBlock instances get InitBlock; the two container cases skip it.
            If TypeOf rtnBlock Is BaseSearchBlock Then rtnBlock.InitBlock()
            meActiveContainer.AddChildBlock(rtnBlock)
            ' Settings are applied after AddChildBlock so the container can include the new child,
            ' and focus is set last, once the block is in place.
            meActiveContainer.SetBlockSettings()
            rtnBlock.SetFocus()
        Else
            Throw New InvalidOperationException("unknown searchtype " & searchType.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Unlike AddSearchBlock, this always targets the top container. The IPC list is loaded only
    ''' after the block has been added and the settings applied.
    ''' </summary>
    Public Sub AddIPCBlock(ByVal ipcLst() As IPCSelect.IPCItem)
        Dim ipcBlock As New SBIPC
        ipcBlock.InitBlock()
        meTopContainer.AddChildBlock(ipcBlock)
        meTopContainer.SetBlockSettings()
        ipcBlock.InitIPCList(ipcLst)
    End Sub

    ''' <summary>
    ''' Same sequence as the previous overload; the five flags are passed straight through to
    ''' InitIPCList with the list.
    ''' </summary>
    Public Sub AddIPCBlock(ByVal ipcLst() As IPCSelect.IPCItem, ByVal eclaChk As Boolean, ByVal cpcChk As Boolean, ByVal icoChk As Boolean, ByVal ipcChk As Boolean, ByVal smrtChk As Boolean)
        Dim ipcBlock As New SBIPC
        ipcBlock.InitBlock()
        meTopContainer.AddChildBlock(ipcBlock)
        meTopContainer.SetBlockSettings()
        ipcBlock.InitIPCList(ipcLst, eclaChk, cpcChk, icoChk, ipcChk, smrtChk)
    End Sub

    Public Sub AddAppInvBlock(ByVal lst As Generic.Dictionary(Of Integer, String), ByVal isApp As Boolean)
        ' Passes 0 as the AppSearchType, which only the applicant branch uses.
        AddAppInvBlock(lst, isApp, 0)
    End Sub

    ''' <summary>
    ''' Builds an applicant block when isApp is true, otherwise an inventor block, and adds it to
    ''' the top container. inAssType is ignored for inventors.
    ''' </summary>
    Public Sub AddAppInvBlock(ByVal lst As Generic.Dictionary(Of Integer, String), ByVal isApp As Boolean, ByVal inAssType As SearchArea.SBApplicant.AppSearchType)
        Dim AppInvBlock As BaseSearchBlock
        If isApp Then
            AppInvBlock = New SBApplicant
        Else
            AppInvBlock = New SBInventor
        End If
        AppInvBlock.InitBlock()
        meTopContainer.AddChildBlock(AppInvBlock)
        meTopContainer.SetBlockSettings()
        If isApp Then
            DirectCast(AppInvBlock, SBApplicant).InitList(lst, inAssType)
        Else
            DirectCast(AppInvBlock, SBInventor).InitList(lst)
        End If
    End Sub

    ''' <summary>
    ''' Returns False without saving when the XML gives no search object, or when the name already
    ''' exists and the user does not answer Yes. On Yes, the saved search with that name is
    ''' overwritten under its existing id.
    ''' </summary>
    Public Function SaveXMLSearch(ByVal inXML As String, ByVal newName As String) As Boolean
        Dim sObj As IxsaLix.Types.Search.Object = SearchIO.XmlToSearchObject(inXML)

        Dim dlg As New Common.Forms.DialogBox
        Dim isOk As Boolean = False
        Dim searchId As Integer = 0

        If sObj IsNot Nothing Then
            'Search location
            MeGlob.Glob.SearchList.Refresh()
            If MeGlob.Glob.SearchList.IsNameInList(newName, IxsaLix.Types.Search.Location.Saved, searchId) Then
                'ask user to overwrite existing search
                dlg.ShowYesNo(LngSelect.LocalisationDb.GetLng(2307))
                If dlg.ClickedButton Is dlg.Buttons.Yes Then
                    isOk = True
                    sObj.isNew = False
                    ' searchId is the id IsNameInList found for the existing name, so the save
                    ' replaces that entry instead of creating a new one.
                    sObj.id = searchId
                End If
            Else
                isOk = True
                sObj.isNew = True
            End If
        End If

        ' Stamps the name, creation time and current user onto the object, and sets its type to
        ' Saved before it is written.
        If isOk Then
            sObj.isVisible = True
            sObj.name = newName.Trim
            sObj.crTme = DateTime.Now
            sObj.ownerId = MeGlob.Glob.User.Id
            sObj.ownerName = MeGlob.Glob.User.Name

            SearchIO.SetSObjType(sObj, IxsaLix.Types.Search.Location.Saved)
            SearchIO.Save(sObj)
        End If
        Return isOk
    End Function

    ''' <summary>
    ''' Starts from column 0 of the top container's block list, and marshals to the UI thread when
    ''' called from another thread.
    ''' </summary>
    Public Sub UpdateResultSetBlocks()
        If meTopContainer.InvokeRequired Then
            meTopContainer.Invoke(New MethodInvoker(Sub() UpdateResultSetBlocks(meTopContainer.GetBlockListCol(0))))
        Else
            UpdateResultSetBlocks(meTopContainer.GetBlockListCol(0))
        End If
    End Sub

    ''' <summary>
    ''' Walks the controls recursively: result-set blocks rebuild their drop-down items, nested
    ''' containers are searched through their own column 0, and all other controls are skipped.
    ''' </summary>
    Private Sub UpdateResultSetBlocks(ByVal inCtrlCol As Generic.Dictionary(Of Integer, Windows.Forms.Control))
        Dim tmpBlock As BaseBlock

        For Each val As Windows.Forms.Control In inCtrlCol.Values
            tmpBlock = val
            If TypeOf (tmpBlock) Is SBResultSet Then
                DirectCast(tmpBlock, SBResultSet).SetDropDownItems()
            ElseIf TypeOf (tmpBlock) Is BaseSearchContainer Then
                UpdateResultSetBlocks(DirectCast(tmpBlock, BaseSearchContainer).GetBlockListCol(0))
            End If
        Next
    End Sub

    Public Sub MinimizeAll()
        meTopContainer.MinimizeAll()
    End Sub

    ''' <summary>
    ''' An empty search ends in a plain Exception rather than an empty report.
    ''' </summary>
    Public Function MakeSearchReport() As String
        If TopContainer.IsEmpty Then
            Throw New Exception("Please insert a search")
        End If
        Return TopContainer.MakeSearchReport
    End Function

    ''' <summary>
    ''' Besides clearing the blocks, this sends new blocks back to the top container and resets the
    ''' shared dialog values to -99, -99 and False.
    ''' </summary>
    Public Sub ClearSearch()
        meTopContainer.Clear()
        meActiveContainer = meTopContainer

        SearchAreaDialog.Default.AppendResId = -99
        SearchAreaDialog.Default.SaveResId = -99
        SearchAreaDialog.Default.DateBehind = False
    End Sub

    Public Sub ClearSimpleSearch()
        ' Runs on the active container but is given the top container as an argument.
        meActiveContainer.ClearAllSimpleBlocks(meTopContainer)
    End Sub

    Public Sub RefreshSearchWindow()
        meTopContainer.Invalidate(meTopContainer.ClientRectangle, True)
    End Sub

    Public Sub SetAllContainerInactive()
        meTopContainer.SetIsActive(False, True)
    End Sub

    Private Sub TopContainer_BracketSelected(ByVal sender As BaseBlock, ByVal selectedBracket As BaseBlock.BracketItemType) Handles meTopContainer.BracketSelected
        meTopContainer.SetBlockSettings()
    End Sub

    Private Sub TopContainer_WasSetActive(ByVal sender As BaseSearchContainer) Handles meTopContainer.WasSetActive
        ' Every container is made inactive first, so the sender, activated afterwards, is the one
        ' left active and stored as the target for new blocks.
        SetAllContainerInactive()
        ' BasePanel's overload: the sender is set active without raising WasSetActive again.
        DirectCast(sender, BasePanel).SetIsActive(True, True)
        meActiveContainer = sender
    End Sub

    Private Sub TopContainer_TitleChanged(ByVal oldTitle As String, ByVal newTitle As String) Handles meTopContainer.TitleChanged
        SearchAreaDialog.Default.SetTitle(newTitle)
    End Sub

    Public Sub TopContainer_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles meTopContainer.DragDrop
        ' Each drag handler passes the event on only when the sending block is enabled, so
        ' disabled blocks ignore drags.
        If DirectCast(sender, BaseBlock).IsEnabled Then dragDropManager.DragDrop(sender, e)
    End Sub

    Public Sub TopContainer_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles meTopContainer.DragEnter
        If DirectCast(sender, BaseBlock).IsEnabled Then dragDropManager.DragEnter(sender, e)
    End Sub

    Public Sub TopContainer_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles meTopContainer.DragLeave
        If DirectCast(sender, BaseBlock).IsEnabled Then dragDropManager.DragLeave(sender, e)
    End Sub

    Public Sub TopContainer_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles meTopContainer.DragOver
        If DirectCast(sender, BaseBlock).IsEnabled Then dragDropManager.DragOver(sender, e)
    End Sub

    Private Sub TopContainer_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles meTopContainer.Layout
        ' Invalidating the full bounds with children included repaints the whole tree after every
        ' layout pass.
        meTopContainer.Invalidate(meTopContainer.Bounds, True)
    End Sub

    ''' <summary>
    ''' When a container reports it was enabled, the whole tree is disabled first and then the
    ''' sender is enabled again. When it reports it was disabled, its search is refreshed only if it
    ''' has an id of 0 or more; -1 means there is nothing to refresh.
    ''' </summary>
    Private Sub meTopContainer_ContEnabledChanged(ByVal sender As Object, ByVal isEnabled As Boolean) Handles meTopContainer.ContEnabledChanged
        If isEnabled Then
            meTopContainer.SetRecursivEnabled(False)
            DirectCast(sender, BaseSearchContainer).Enable()
        Else
            Dim searchId As Long = DirectCast(sender, ContFinal).GetSearchId
            If searchId > -1 Then
                meTopContainer.RefreshSearch(searchId, sender)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Leaves sObj unchanged when ServerTreeList is Nothing. Otherwise it builds a public-segment
    ''' mask from the top group's child segments, plus sgtId and newId when they are positive, and
    ''' adds it to sObj as one more "and" field.
    ''' </summary>
    Public Sub AppendPublicSegment(ByRef sObj As IxsaLix.Types.Search.Object)
        If MeGlob.Glob.ServerTreeList Is Nothing Then Exit Sub
        Dim topGrpId As Long = 0
        Dim ipcId As Long = 0
        Dim sgtId As Long = 0
        Dim newId As Long = 0

        Dim inParse As New SearchArea.DownLoadCommon.Parse
        Dim searchField As New IxsaLix.Types.Search.Field
        Dim mySb As New System.Text.StringBuilder

        ' Fills topGrpId, ipcId, sgtId and newId through its arguments; only the top group id,
        ' sgtId and newId are used below.
        MeGlob.Glob.ServerTreeList.GetTopSgtId(topGrpId, ipcId, sgtId, newId)

        'find the public segments below the top group and add them to the search mask
        Dim sgtLst As Generic.Dictionary(Of Long, VelneZa.SegmentModel) = MeGlob.Glob.ServerTreeList.GetTopPubSgtList()
        For Each sm As VelneZa.SegmentModel In sgtLst.Values
            If sm.ParId = topGrpId Then
                'add public Id to mask
                mySb.Append(sm.Id.ToString)
            End If
        Next

        If sgtId > 0 Then mySb.Append(sgtId.ToString)
        If newId > 0 Then mySb.Append(newId.ToString)

        'Now that we have the search mask, add the search field
        searchField.pos = sObj.fields.Count + 1
        searchField.op = "and"
        ' The Cnd element is created before CreateSearchXML writes into the parser, and the
        ' finished source is converted into the field's condition XML.
        inParse.CreateXmlEty("Cnd")
        SBPublicSegment.CreateSearchXML(inParse, searchField.pos, mySb.ToString, "", 0)
        searchField.xmlCond = ContFinal.GetFieldXML(inParse.GetSource)

        'Add the search field to the search object
        sObj.fields.Add(searchField.pos, searchField)
    End Sub
End Class
