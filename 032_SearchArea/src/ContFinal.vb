' Turns a search strategy container into three forms: a stored Search.Object for saving, a
' SearchBase tree for running, and a text report. It can also rebuild its child blocks from a
' stored Search.Object. Children are either search blocks or nested ContFinal containers, and
' every walk over them recurses into the nested ones. meOpenedSearchObject holds the search last
' opened or saved; Save, Enable, GetSearchLocation, CreateSearchObject and RefreshSearch all
' depend on it. Citation settings live as one string in mCitOptions, written by the citation
' dialog and by OpenFromSearchObj and read by CreateSearchObject and GetCitationSearch.
Imports System.Windows.Forms
Imports IxsaLix.Types
Imports IxsaLix.Types.Search.Object
Imports SearchObject = IxsaLix.Types.Search.Object
Imports SearchArea.Common
Imports Common.Forms
Imports Common.Diagnostics
Imports SearchArea.Dlg2Search
Imports LngSelect

''' <summary>
''' A container block whose children are combined in list order by their operators; it can itself
''' sit inside another ContFinal as a subsearch.
''' </summary>
Public Class ContFinal
    Inherits BaseSearchContainer

    ''' <summary>
    ''' Kept so the SearchSelected handler of the previous open dialog can be removed before a new
    ''' dialog is wired up.
    ''' </summary>
    Private mOpenSearchDialog As SaveSearchDialog = Nothing
    ''' <summary>
    ''' Nothing means the container holds an unsaved search. Save and OpenFromSearchObj set it and
    ''' Clear resets it, so it decides whether the next Save replaces or creates.
    ''' </summary>
    Private meOpenedSearchObject As SearchObject = Nothing
    ''' <summary>
    ''' Format is "active:family,citations,citedBy,citIndex,citedByIndex,mask", for example
    ''' "1:1,0,1,3,2,5": active, family on, citations off, cited-by on, zero-based indices 2 and 1
    ''' stored plus one, mask 5.
    ''' </summary>
    Private mCitOptions As String = ""
    ''' <summary>
    ''' At most one error balloon exists at a time; it is disposed when replaced and when the
    ''' container is disposed.
    ''' </summary>
    Private mErrorToolTip As ToolTip = Nothing

    ''' <summary>
    ''' The toolbar save never shows the dialog; it saves under Title in the location of the opened
    ''' search, or Simple when none is open.
    ''' </summary>
    Protected Overrides Sub OnSaveButtonClick()
        MyBase.OnSaveButtonClick()
        Save(False, True, GetSearchLocation())
    End Sub

    Private Sub btnCitation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCitation.Click
        Try
            Dim cit As New SearchArea.SearchCitationViewModel()
            Dim frmcit As New SearchArea.FormSearchCitation(cit)

            ' A string without a "0:" or "1:" prefix is treated as inactive and parsed whole as
            ' the value list.
            Dim options As String = mCitOptions
            Dim bIsActive As Boolean = False
            If mCitOptions.StartsWith("0:") Or mCitOptions.StartsWith("1:") Then
                bIsActive = IIf(mCitOptions.Substring(0, 1) = "1", True, False)
                options = mCitOptions.Substring(2)
            End If

            ' Fewer than six comma-separated values leaves the view model at its defaults; an
            ' empty mCitOptions splits into one empty element and so sets nothing.
            Dim values() As String = options.Split(",")
            If values.Length > 5 Then
                cit.GetPatentFamily = IIf(values(0).Trim() = "1", True, False)
                cit.GetCitations = IIf(values(1) = "1", True, False)
                cit.GetCitatedBy = IIf(values(2) = "1", True, False)
                ' Indices are stored one-based and the view model is zero-based, so a stored "3"
                ' selects index 2.
                If IsNumeric(values(3)) Then cit.CitationsSelectedIndex = Convert.ToInt32(values(3)) - 1
                If IsNumeric(values(4)) Then cit.CitatedBySelectedIndex = Convert.ToInt32(values(4)) - 1
                If IsNumeric(values(5)) Then cit.SelMask = Convert.ToInt32(values(5))
            End If
            cit.SearchEnabled = bIsActive

            ' The form returns a nullable Boolean; only an explicit True accepts the changes, and
            ' Nothing or False counts as cancel.
            Dim dlgRes As Boolean? = frmcit.ShowDialog()
            If dlgRes.HasValue AndAlso dlgRes.Value Then
                'Patent / Family; Citations; Cited By; Number selected Citations; Number selected Cited by;
                mCitOptions = ""
                ' The string is rebuilt in full. For example, enabled with family, no citations,
                ' cited-by, indices 0 and 2 and mask 7 gives "1:1,0,1,1,3,7".
                mCitOptions += IIf(cit.SearchEnabled, "1", "0") + ":"
                mCitOptions += If(cit.GetPatentFamily, "1", "0") + ","
                mCitOptions += If(cit.GetCitations, "1", "0") + ","
                mCitOptions += If(cit.GetCitatedBy, "1", "0") + ","
                mCitOptions += (cit.CitationsSelectedIndex + 1).ToString() + ","
                mCitOptions += (cit.CitatedBySelectedIndex + 1).ToString() + ","
                mCitOptions += cit.SelMask.ToString()
                ' The button shows whether the citation search is now enabled.
                btnCitation.SetChecked(cit.SearchEnabled, False)
            Else
                ' On cancel the button returns to the state parsed from the stored string, and
                ' mCitOptions is left unchanged.
                btnCitation.SetChecked(bIsActive, False)
            End If

        Catch ex As Exception
            ' Any error while parsing or showing the dialog is reported here, and mCitOptions is
            ' only replaced after the dialog was accepted.
            MsgBox(ex.Message)
        End Try
    End Sub

    Public ReadOnly Property ActiveSearchObject() As SearchObject
        Get
            Return Me.meOpenedSearchObject
        End Get
    End Property

    ''' <summary>
    ''' Returns Simple for an unsaved container, otherwise the location the opened search was stored
    ''' in.
    ''' </summary>
    Public Function GetSearchLocation() As IxsaLix.Types.Search.Location
        Dim inloc As IxsaLix.Types.Search.Location = Search.Location.Simple
        If Me.meOpenedSearchObject IsNot Nothing Then
            inloc = Me.meOpenedSearchObject.type
        End If
        Return inloc
    End Function

    ''' <summary>
    ''' This overload always goes through the save dialog when a new search is needed.
    ''' </summary>
    Public Sub Save(ByVal makeNew As Boolean)
        Me.Save(makeNew, False, Me.GetSearchLocation)
    End Sub

    ''' <summary>
    ''' Picks the target in one of three ways: by Title without a dialog (noDialog), through the
    ''' save dialog (makeNew or nothing opened), or by overwriting the opened search. It then checks
    ''' for recursion, writes through SearchIO, adopts the result as the opened search, and may
    ''' resave the parent container.
    ''' </summary>
    Public Sub Save(ByVal makeNew As Boolean, ByVal noDialog As Boolean, ByVal inloc As Search.Location)
        Dim DoReplace As Boolean = False
        Dim idToReplace As Integer = 0
        Dim newName As String = ""
        Dim checkName As Boolean = True

        Dim id As Long
        Dim oldName As String = ""
        Dim filePath As String = ""
        Dim searchObj As SearchObject = Nothing
        Dim dlg As New Common.Forms.DialogBox()

        If Me.meOpenedSearchObject IsNot Nothing Then
            ' Permission levels are looked up per user id; below 2 the user may not overwrite the
            ' opened search, but saving it as a new search (makeNew) is still allowed.
            If Me.meOpenedSearchObject.pms(MeGlob.Glob.User.Id) < 2 And Not makeNew Then
                dlg.ShowOk("No permission.")
                Exit Sub
            End If
        End If

        If noDialog Then
            Dim location As IxsaLix.Types.Search.Location = Search.Location.Simple
            ' A nested container uses its parent's location, but this value only matters when no
            ' search is opened yet.
            If Me.Parent IsNot Nothing Then
                If TypeOf Me.Parent Is BaseSearchContainer Then
                    location = DirectCast(Me.Parent, ContFinal).GetSearchLocation
                End If
            End If
            ' A new search needs a non-blank Title. If the name already exists in the location,
            ' the user must confirm, and the existing id is reused so that entry is replaced. A
            ' blank Title saves nothing.
            If meOpenedSearchObject Is Nothing Then
                'New Search
                If Title.Trim.Length > 0 Then
                    If MeGlob.Glob.SearchList.IsNameInList(Title, location, idToReplace) Then
                        dlg.ShowYesNo(LocalisationDb.GetLng(2307)) ' "Sie überschreiben ein vorhandenen Namen. Trotzdem ersetzen?"
                        If dlg.ClickedButton Is dlg.Buttons.Yes Then
                            searchObj = GetSearchObjectForSave(False, Title, idToReplace, location, "")
                        Else
                            Exit Sub
                        End If
                    Else
                        searchObj = GetSearchObjectForSave(True, Title, 0, location, "")
                    End If
                Else
                    Exit Sub
                End If
            Else
                If Title.Trim.Length > 0 Then
                    ' The comparison is trimmed and case-insensitive, so "Query " and "query"
                    ' count as the same name, and the opened search's id, type and path are kept.
                    If Title.Trim.ToLower.Equals(meOpenedSearchObject.name.Trim.ToLower) Then
                        'Selber Name -> Speichern immer ohne Frage möglich (Replace)
                        searchObj = GetSearchObjectForSave(False, meOpenedSearchObject.name, meOpenedSearchObject.id, meOpenedSearchObject.type, meOpenedSearchObject.filePath)
                    Else
                        ' A renamed search is checked against names in the opened search's own
                        ' location, not the parent's.
                        If MeGlob.Glob.SearchList.IsNameInList(Title, meOpenedSearchObject.type, idToReplace) Then
                            dlg.ShowYesNo(LocalisationDb.GetLng(2307)) ' "Sie überschreiben ein vorhandenen Namen. Trotzdem ersetzen?"
                            If dlg.ClickedButton Is dlg.Buttons.Yes Then
                                searchObj = GetSearchObjectForSave(False, Title, idToReplace, meOpenedSearchObject.type, "")
                            Else
                                Exit Sub
                            End If
                        Else
                            searchObj = GetSearchObjectForSave(True, Title, 0, meOpenedSearchObject.type, "")
                        End If
                    End If
                Else
                    'Keinen Namen. Immer Replace (Name aus OpenedSearchObj) (es wird nicht nach Namen gefragt - unbenannt)
                    searchObj = GetSearchObjectForSave(False, "", meOpenedSearchObject.id, meOpenedSearchObject.type, meOpenedSearchObject.filePath)
                End If
            End If
        ElseIf (makeNew Or meOpenedSearchObject Is Nothing) Then
            ' 'Neue Suche'
            Dim defName As String = ""
            ' The dialog preselects the opened search's name when saving a copy.
            If Me.meOpenedSearchObject IsNot Nothing Then
                defName = Me.meOpenedSearchObject.name
            End If
            If ShowSaveDialog(inloc, newName, DoReplace, idToReplace, filePath, defName) = False Then
                Exit Sub
            Else
                ' An idToReplace of 0 from the dialog means a fresh name, so isNew is True; any
                ' other id overwrites that entry.
                searchObj = GetSearchObjectForSave(idToReplace = 0, newName, idToReplace, inloc, filePath)
                checkName = False 'wird schon im saveDlg überprüft
            End If
        Else
            ' A plain Save of an opened search overwrites it with the same name, id, location and
            ' path.
            searchObj = GetSearchObjectForSave(False, meOpenedSearchObject.name, meOpenedSearchObject.id, meOpenedSearchObject.type, meOpenedSearchObject.filePath)
        End If

        ' searchObj is still Nothing here if the container has no blocks. In that case this
        ' throws.
        If searchObj Is Nothing Then
            Throw New Exception("Search is empty")
        End If

        ' The recursion check runs before anything is written, so a cyclic nesting is never
        ' stored. Searches from a file skip this check.
        If Not searchObj.type = Search.Location.file And CheckForRecursiveSearch(searchObj) Then
            ShowRecursivSearchMessage()
            Exit Sub
        End If

        ' A new entry has to be recorded in the parent when this container had no saved search
        ' before, or only an invisible (unnamed) one.
        Dim addSearchToCont As Boolean = False

        If searchObj.isNew Then
            If meOpenedSearchObject Is Nothing Then
                addSearchToCont = True
            ElseIf meOpenedSearchObject.isVisible = False Then
                addSearchToCont = True
            End If
        End If
        ' makeNew always sets pms to 4, even when the search replaces an existing entry.
        If makeNew Then
            'New Search -> No admin
            searchObj.pms = 4
        End If

        ' A second name check for copies, skipped when the save dialog already checked the name.
        ' And does not short-circuit, so IsNameInList always runs and fills id. On Yes the
        ' existing entry with that id is removed before the new one is written.
        If MeGlob.Glob.SearchList.IsNameInList(searchObj.name, searchObj.type, id) And makeNew And checkName Then
            Dim dlgres As Windows.Forms.DialogResult = MessageBox.Show(LocalisationDb.GetLng(2307), "Name already exists", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) ' "Dieser Name existiert bereits. Ersetzen?"
            If Not dlgres = System.Windows.Forms.DialogResult.Yes Then
                Exit Sub
            End If
            Dim removeSearchObject As SearchObject = MeGlob.Glob.SearchList(id)
            SearchIO.Remove(removeSearchObject)
            SearchIO.Save(searchObj)
        Else
            SearchIO.Save(searchObj)
        End If

        ' From here on a plain Save overwrites this stored object, and the title shows its trimmed
        ' name.
        Me.meOpenedSearchObject = searchObj
        Title = searchObj.name

        'Hinzufügen es es noch nicht in Cont vorhanden (Suchstrategie ist ein 1. Eintrag)
        If addSearchToCont And Not isTopContainer Then
            ' The parent is saved without a dialog so its stored search picks up the new
            ' subsearch. Each parent runs the same check, so this can climb up to the top
            ' container.
            CType(Me.Parent, ContFinal).Save(False, True, CType(Me.Parent, ContFinal).GetSearchLocation)
        End If

    End Sub

    ''' <summary>
    ''' Builds the object without validation (GetSearchObject(True)) and returns Nothing when the
    ''' container has no blocks. A blank name makes the search invisible. The result settings are
    ''' copied from the shared SearchManager, which is the reverse of what OpenFromSearchObj does
    ''' for the top container.
    ''' </summary>
    Private Function GetSearchObjectForSave(ByVal makeNew As Boolean, ByVal name As String, ByVal id As Integer, ByVal loc As Search.Location, ByVal filePath As String) As SearchObject
        Dim SearchObject As SearchObject = GetSearchObject(True)
        If SearchObject IsNot Nothing Then
            SearchObject.name = name.Trim
            SearchObject.isNew = makeNew
            SearchObject.id = id
            SearchObject.type = loc
            SearchObject.filePath = filePath
            SearchObject.isVisible = If(SearchObject.name.Trim.Length = 0, False, True)
            SearchObject.appendResultId = SearchAreaDialog.Default.SearchManager.AppendResId
            SearchObject.saveResultId = SearchAreaDialog.Default.SearchManager.SaveResId
            SearchObject.saveResultName = SearchAreaDialog.Default.SearchManager.SaveResName
            SearchObject.dateBehind = SearchAreaDialog.Default.SearchManager.DateBehind
        End If

        Return SearchObject
    End Function

    ''' <summary>
    ''' The ByRef arguments are filled by the dialog. It returns False when the user cancels, and
    ''' then Save stores nothing.
    ''' </summary>
    Private Function ShowSaveDialog(ByVal location As IxsaLix.Types.Search.Location, ByRef newName As String, ByRef doReplace As Boolean, ByRef idToReplace As Integer, Optional ByRef filePath As String = "", Optional ByVal defaultSelSearchNme As String = "") As Boolean
        Dim sDlg As New SearchArea.SaveSearchDialog(location)
        Return sDlg.ShowSave(newName, doReplace, idToReplace, filePath, defaultSelSearchNme)
    End Function

    ''' <summary>
    ''' Detaching the old handler first means only the newest dialog's selection reaches this
    ''' container.
    ''' </summary>
    Public Sub OpenSearch(ByVal location As Search.Location, ByVal bShowLocation As Boolean)
        If mOpenSearchDialog IsNot Nothing Then
            RemoveHandler mOpenSearchDialog.SearchSelected, AddressOf SearchSelected
            mOpenSearchDialog = Nothing
        End If
        mOpenSearchDialog = New SearchArea.SaveSearchDialog(location)
        mOpenSearchDialog.ShowLocation = bShowLocation

        AddHandler mOpenSearchDialog.SearchSelected, AddressOf SearchSelected
        mOpenSearchDialog.ShowOpen()
    End Sub

    ''' <summary>
    ''' Invoke runs the load on the control's UI thread and blocks until it finishes. The selection
    ''' type t is not used.
    ''' </summary>
    Private Sub SearchSelected(ByVal sObj As Search.Object, ByVal t As FormOpenSaveSearch.SearchSelectType)
        'Set the search contents to the seleted search
        Me.Invoke(New MethodInvoker(Sub()
                                        Me.OpenFromSearchObj(sObj, False, False)
                                    End Sub))
    End Sub

    Public Sub ShowCannotReplaceMessage()
        Dim d As New Common.Forms.DialogBox()
        d.ShowOk(LocalisationDb.GetLng(2331), "SIP", d.Images.Warning) ' "Cannot replace item"
    End Sub

    Public Sub ShowRecursivSearchMessage()
        Dim d As New Common.Forms.DialogBox()
        d.ShowOk(LocalisationDb.GetLng(2332), "SIP", d.Images.Warning) ' "Rekursive Suche"
    End Sub

    ''' <summary>
    ''' Depth-first walk in which idList holds the ids on the current path from the root. Example:
    ''' search 5 contains 7, which contains a subsearch with id 5; at that point the list is [5,7],
    ''' so the result is True. Unsaved searches (id 0) are never added.
    ''' </summary>
    Public Function CheckForRecursiveSearch(ByVal sObj As Search.Object, Optional ByVal idList As List(Of Long) = Nothing) As Boolean
        Dim ret As Boolean = False
        If idList Is Nothing Then idList = New List(Of Long)
        ' A missing object counts as not recursive; this also ends the walk at fields whose
        ' subsearch object is Nothing.
        If sObj Is Nothing Then
            ret = False
            Exit Function
        End If

        If sObj.id <> 0 Then
            idList.Add(sObj.id)
        End If

        For Each f As Search.Field In sObj.fields.Values
            If f.isSubSearch AndAlso f.subSearchObj IsNot Nothing Then
                If idList.Contains(f.subSearchObj.id) Then
                    ret = True
                Else
                    ' Each branch gets its own copy of the path, so two sibling subsearches that
                    ' reuse the same child are not reported as a cycle.
                    ret = CheckForRecursiveSearch(f.subSearchObj, CloneIdList(idList))
                End If
                If ret Then
                    Exit For
                End If
            End If
        Next

        Return ret
    End Function

    ''' <summary>
    ''' A shallow copy, so recursion into one branch cannot add ids seen by the next branch.
    ''' </summary>
    Private Function CloneIdList(ByVal inLst As List(Of Long)) As List(Of Long)
        Dim lst As New List(Of Long)

        For Each i As Long In inLst
            lst.Add(i)
        Next

        Return lst
    End Function

    Public Sub RefreshSearch(ByVal id As Long)
        Me.RefreshSearch(id, Nothing)
    End Sub

    ''' <summary>
    ''' Reloads this container if it shows the search with this id, unless it is excludeObj. After a
    ''' reload it does not descend, because the reload rebuilds the children. Otherwise it searches
    ''' direct ContFinal children for the same id.
    ''' </summary>
    Public Sub RefreshSearch(ByVal id As Long, ByRef excludeObj As Object)
        If Not Me Is excludeObj Then
            If Me.meOpenedSearchObject IsNot Nothing Then
                If Me.meOpenedSearchObject.id = id Then
                    Me.RefreshSearch()
                    Exit Sub
                End If
            End If
        End If

        ' Only ContFinal controls placed directly in Controls are visited; deeper levels are
        ' reached through each child's own call.
        For Each obj In Me.Controls
            If TypeOf obj Is ContFinal Then
                DirectCast(obj, ContFinal).RefreshSearch(id, excludeObj)
            End If
        Next
    End Sub

    Public Sub RefreshSearch()
        Dim so As SearchObject = Nothing
        If Me.meOpenedSearchObject IsNot Nothing Then
            ' Rereads the stored version by id. If it cannot be found, the container keeps its
            ' current contents.
            If SearchIO.GetSearch(Me.meOpenedSearchObject.id, SearchIO.SearchLocation.localNew, so) Then
                Me.OpenFromSearchObj(so, False)
                'Auch die ganzen Subsuchen auf Disable setzen
                If Not isTopContainer Then
                    Me.Disable()
                End If
            End If
        End If
    End Sub

    Public Function GetSearchId() As Long
        ' -1 signals that no search is opened, as distinct from the id 0 of an unsaved object.
        Dim id As Long = -1
        If Me.meOpenedSearchObject IsNot Nothing Then
            id = Me.meOpenedSearchObject.id
        End If

        Return id
    End Function

    Public Overrides Sub Clear()
        MyBase.Clear()
        ' Forgetting the opened search makes the next Save treat the container as new.
        meOpenedSearchObject = Nothing
        Me.Title = ""
    End Sub

    ''' <summary>
    ''' Returns True when the name is free or the user agrees to replace it, and False only when an
    ''' existing name is declined.
    ''' </summary>
    Private Function CheckSearchExists(ByVal inName As String) As Boolean
        Dim retVal As Boolean = True

        If MeGlob.Glob.SearchList.IsNameInList(inName) Then
            Dim dlgres As Windows.Forms.DialogResult = MessageBox.Show(LocalisationDb.GetLng(2307), "Name already exists", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) ' "Dieser Name existiert bereits. Ersetzen?"

            If dlgres = System.Windows.Forms.DialogResult.Yes Then
                retVal = True
            Else
                retVal = False
            End If

        End If
        Return retVal
    End Function

    ''' <summary>
    ''' noValidCheck True builds the object even if blocks fail validation; Save, drag and drop, and
    ''' the report use that mode.
    ''' </summary>
    Public Function GetSearchObject(Optional ByVal noValidCheck As Boolean = False) As SearchObject
        Dim search As SearchObject = Nothing
        search = CreateSearchObject(noValidCheck)
        Return search
    End Function

    ''' <summary>
    ''' With no block the message appears as a box, and an empty message with a block shows nothing.
    ''' The balloon is anchored at the block's top-left corner converted to container coordinates.
    ''' The text is the title, because the body is blank.
    ''' </summary>
    Public Sub ShowErrorToolTip(ByVal errorBlock As [BaseBlock], ByVal errormessage As String)
        If errorBlock Is Nothing Then
            MsgBox(errormessage, MsgBoxStyle.Exclamation)
        Else
            If errormessage.Length > 0 Then
                If mErrorToolTip IsNot Nothing Then mErrorToolTip.Dispose()
                Dim tp As New ToolTip()
                mErrorToolTip = tp
                Dim pp As Point = errorBlock.PointToScreen(New Point(0, 0))
                Dim pp2 As Point = Me.PointToClient(pp)
                tp.IsBalloon = True
                tp.UseAnimation = True
                tp.ToolTipIcon = ToolTipIcon.Error
                tp.ToolTipTitle = errormessage
                ' The first Show with a 1 ms timeout comes before the 3000 ms Show that keeps the
                ' balloon up for three seconds.
                tp.Show("  ", Me, pp2, 1)
                tp.Show("  ", Me, pp2, 3000)
            End If
        End If
    End Sub

    Private Sub ContFinal_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Releases the last error balloon along with the container.
        If mErrorToolTip IsNot Nothing Then
            mErrorToolTip.Dispose()
            mErrorToolTip = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Folds the blocks left to right, and the first block's operator is ignored. AND and NOT bind
    ''' tighter than a preceding OR. Example: A or B and C first gives OR(A,B), then C with "and"
    ''' replaces OR's right side, giving OR(A, AND(B,C)). Adding "and D" gives OR(A,
    ''' AND(AND(B,C),D)).
    ''' </summary>
    Public Overrides Function GetSearch() As SearchBase
        Dim sList As Common.Collections.SortedObjectList = GetBlockList(0)
        Dim blChld As [BaseBlock] = TryCast(sList.First(), BaseBlock)

        If blChld IsNot Nothing Then
            Dim e1 As SearchBase = Nothing
            Try
                e1 = blChld.GetSearch()
            Catch ex As Exception
                ' The failure is rethrown as a BlockException carrying the failing block.
                Throw New BlockException(ex.Message, blChld, ex)
            End Try

            ' The list works as a cursor: First starts it, and each Next moves it on.
            blChld = TryCast(sList.Next(), BaseBlock)

            If blChld IsNot Nothing Then
                Do
                    Dim op As String = blChld.GetOperator()
                    Dim logOp As New SearchOperator()
                    If op = "and" Then
                        logOp.Type = SearchOperator.SearchOperatorType.andoperator
                    ElseIf op = "or" Then
                        logOp.Type = SearchOperator.SearchOperatorType.oroperator
                    ElseIf op = "not" Then
                        logOp.Type = SearchOperator.SearchOperatorType.notoperator
                    Else
                        ' Operator strings are matched case-sensitively; anything other than
                        ' "and", "or" or "not" aborts the whole search.
                        Throw New InvalidOperationException("Invalid operator: " + op)
                    End If

                    Dim e1Or As SearchOperator = TryCast(e1, SearchOperator)
                    ' Only the top node of the accumulated tree is examined, so the regrouping
                    ' reaches just one OR level deep.
                    If e1Or IsNot Nothing AndAlso ((logOp.Type = SearchOperator.SearchOperatorType.andoperator) Or (logOp.Type = SearchOperator.SearchOperatorType.notoperator)) AndAlso e1Or.Type = SearchOperator.SearchOperatorType.oroperator Then
                        'Bei And/Not und e1 ist Oder (Und/Order/Oder)
                        logOp.Search1 = e1Or.Search2
                        logOp.Search2 = blChld.GetSearch()
                        e1Or.Search2 = logOp
                        e1 = e1Or
                    Else
                        logOp.Search1 = e1
                        logOp.Search2 = blChld.GetSearch()
                        e1 = logOp
                    End If

                    blChld = TryCast(sList.Next(), BaseBlock)
                    If blChld Is Nothing Then
                        Exit Do
                    End If
                Loop
            End If

            ' Every result is wrapped by GetCitationSearch, whether or not the citation search is
            ' active.
            Return GetCitationSearch(e1)
        End If
        ' Reached only when the container holds no blocks at all.
        Throw New InvalidOperationException("Empty search")
    End Function

    ''' <summary>
    ''' Clones the opened search so that id, name, permissions and other settings carry over, then
    ''' refills the fields from the current blocks. Returns Nothing when there are no blocks.
    ''' </summary>
    Public Function CreateSearchObject(Optional ByVal noValidCheck As Boolean = False) As SearchObject
        Dim pos As Long = 0
        Dim sList As Common.Collections.SortedObjectList
        sList = GetBlockList(0)

        Dim retObj As SearchObject
        Dim blChld As [BaseBlock] = TryCast(sList.First(), BaseBlock)

        If blChld IsNot Nothing Then
            If meOpenedSearchObject Is Nothing Then
                retObj = New SearchObject()
            Else
                retObj = meOpenedSearchObject.Clone()
                retObj.fields.Clear()
            End If

            ' Any id up to 0 marks the object as new (for example -3 or 0); a positive id such as
            ' 12 is treated as an existing stored search.
            If retObj.id < 0 Then
                retObj.isNew = True
            ElseIf retObj.id = 0 Then
                retObj.isNew = True
            ElseIf retObj.id > 0 Then
                retObj.isNew = False
            End If
            Do
                Dim f As Search.Field = Nothing

                If TypeOf blChld Is BaseSearchBlock Then
                    Dim id As BaseSearchBlock = DirectCast(blChld, BaseSearchBlock)
                    ' Empty search blocks produce no field and use no position, so positions stay
                    ' contiguous from 1.
                    If Not id.CheckIsEmpty Then
                        f = New Search.Field()
                        f.op = blChld.GetOperator()
                        f.isSubSearch = False
                        Try
                            f.xmlCond = GetBlockXML(id, noValidCheck)
                        Catch bl As Exception
                            ErrorReporting.reportError(bl)
                            ' In no-validation mode a failing block is reported and the loop
                            ' stops. The object is still returned with the fields built so far,
                            ' and the remaining blocks are dropped.
                            If noValidCheck = True Then
                                Exit Do
                            Else
                                Throw New BlockException(bl.Message, id, bl)
                            End If
                        End Try
                    End If

                ElseIf TypeOf blChld Is ContFinal Then

                    Dim cf As ContFinal = DirectCast(blChld, ContFinal)
                    f = New Search.Field()
                    f.op = blChld.GetOperator()
                    f.isSubSearch = True
                    f.subSrchValType = Search.SubSearchValueType.searchObjectX
                    ' The nested container serializes itself recursively. If it has no blocks,
                    ' subSearchObj is Nothing, which CheckForRecursiveSearch and AddSearchText
                    ' both tolerate.
                    f.subSearchObj = cf.CreateSearchObject(noValidCheck)
                End If
                If f IsNot Nothing Then
                    pos = pos + 1
                    f.pos = pos
                    retObj.fields.Add(pos, f)
                End If
                blChld = TryCast(sList.Next(), BaseBlock)
                If blChld Is Nothing Then
                    Exit Do
                End If
            Loop

            retObj.includeWholeFam = Me.IncludeWholeFam()

            ' Only active citation settings are stored. An inactive "0:..." string is saved as
            ' empty, so reopening gives the dialog defaults.
            If mCitOptions.StartsWith("1:") Then
                retObj.citOptions = mCitOptions
            Else
                retObj.citOptions = ""
            End If

        Else
            retObj = Nothing
        End If

        Return retObj
    End Function

    ''' <summary>
    ''' The block writes its condition into a fresh "Cnd" entity, and the XML of the first field is
    ''' returned. Whether MakeXML succeeded is passed back through success.
    ''' </summary>
    Private Function GetBlockXML(ByVal inBlock As BaseSearchBlock, Optional ByVal noValidCheck As Boolean = False, Optional ByRef success As Boolean = False, Optional ByVal ignoreEmptySB As Boolean = False) As String
        Dim retXML As String = ""
        Dim mParse As New DownLoadCommon.Parse()
        mParse.CreateXmlEty("Cnd")
        success = inBlock.MakeXML(mParse, 0, noValidCheck, False, ignoreEmptySB)
        retXML = mParse.GetFirstFieldXml()
        Return retXML
    End Function

    Public Shared Function GetFieldXML(ByVal inXML As String) As String
        Dim doc As New System.Xml.XmlDocument
        ' With no resolver, LoadXml does not fetch external resources referenced by the input.
        doc.XmlResolver = Nothing
        doc.LoadXml(inXML)
        ' Returns the inner XML two levels below the first node, and throws on malformed input or
        ' a missing child.
        Return doc.FirstChild.FirstChild.InnerXml
    End Function

    ''' <summary>
    ''' Two passes. "Cond" rows become subsearch fields by id (value type 1) or supply the condition
    ''' XML and the name; the last such row wins. Then the "cnd" rows of that XML become fields,
    ''' where an "op" row sets the operator used by the rows that follow.
    ''' </summary>
    Private Function GetSearchObjFromXML(ByVal inObj As Search.Object, ByVal inXML As String)
        Dim cnd As Search.Field
        Dim XmlCnd As New Common.Data.XML.Manager
        Dim strCNDXml As String = ""
        Dim strOp As String = "and"
        If inObj Is Nothing Then
            inObj = New Search.Object()
        End If
        XmlCnd.Source = inXML
        XmlCnd.SetTable("Cond")

        While Not XmlCnd.EOF
            If XmlCnd.ValBool("subSrch") Then
                cnd = New Search.Field()
                cnd.isSubSearch = True
                cnd.subSearchId = XmlCnd.ValNum("val")
                cnd.subSrchValType = 1
                cnd.pos = XmlCnd.ValNum("pos")
                inObj.fields.Add(cnd.pos, cnd)
            Else
                strCNDXml = XmlCnd.ValStr("val")
                inObj.name = XmlCnd.ValStr("name")
            End If
            XmlCnd.MoveNext()
        End While

        If strCNDXml.Trim.Length <> 0 Then
            XmlCnd.Source = strCNDXml
            XmlCnd.SetTable("cnd")
            While Not XmlCnd.EOF
                cnd = New Search.Field()
                cnd.pos = XmlCnd.ValNum("pos")
                cnd.xmlCond = XmlCnd.ActRow.OuterXml
                If XmlCnd.ActRow.Name.Trim.ToLower.Equals("op") Then
                    ' The operator applies until the next op row. For example cond(pos 1), op
                    ' "or", cond(pos 3) yields pos 1 with "and" and pos 3 with "or".
                    strOp = XmlCnd.ValStr("val")
                Else
                    cnd.op = strOp
                    inObj.fields.Add(cnd.pos, cnd)
                End If
                XmlCnd.MoveNext()
            End While
        End If

        Return inObj
    End Function

    ''' <summary>
    ''' Fields are applied in pos order. noSetBlockSettings suppresses per-block settings while
    ''' blocks are added, and SetBlockSettings runs once at the end. The method returns True once at
    ''' least one field was processed and no exception ended the loading.
    ''' </summary>
    Public Function OpenFromSearchObj(ByVal inSrchObj As SearchObject, ByVal isSearchTest As Boolean, Optional ByVal isFromSimpleSearch As Boolean = False) As Boolean
        If inSrchObj Is Nothing Then
            Return False
        End If
        Dim sl As New Common.Collections.SortedObjectList(inSrchObj.fields.Values, "pos", Common.Collections.SortedObjectList.AttributeType.field)
        ' An object with no fields skips the loop and returns False, but its name and the opened
        ' object are still taken over.
        Dim cnd As Search.Field = DirectCast(sl.First(), Search.Field)

        Dim retVal As Boolean = False

        Try
            Me.noSetBlockSettings = True
            ' Clear resets meOpenedSearchObject, so the new object must be assigned after it.
            Me.Clear()
            Me.Title = inSrchObj.name
            Me.meOpenedSearchObject = inSrchObj

            While cnd IsNot Nothing
                retVal = True
                Dim b As BaseSearchBlock
                Dim c As ContFinal

                If cnd.isSubSearch Then
                    If cnd.subSrchValType = Search.SubSearchValueType.searchObjectX Then
                        c = New ContFinal
                        ' A nested container is added only if it opened something, and it is
                        ' disabled in both cases, so subsearches are read-only.
                        If c.OpenFromSearchObj(cnd.subSearchObj, isSearchTest) Then
                            Me.AddChildBlock(c)
                            Me.SetBlockOpertator(c, cnd.op)
                        End If
                        c.Disable()
                    End If
                Else
                    ' The block class comes from the type code in the condition XML. An unknown
                    ' code throws, and the catch below stops loading the remaining fields.
                    b = Me.GetBlockFromSearchType(cnd)

                    b.InitBlock()
                    b.lblCountSpace += 10

                    b.Open(cnd.xmlCond, isSearchTest)

                    ' Outside a search test, blocks are shown minimized.
                    If isSearchTest = False Then b.Minimize()

                    Me.AddChildBlock(b)
                    Me.SetBlockOpertator(b, cnd.op)
                End If

                cnd = DirectCast(sl.Next(), Search.Field)
            End While
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.reportError(ex)
            MsgBox("Could not open Search. " + vbNewLine + vbNewLine + " Details: " + vbNewLine + ex.Message)
            retVal = False
        End Try

        'citation part
        mCitOptions = inSrchObj.citOptions
        ' Citation and family settings are applied even if loading the blocks failed.
        IncludeWholeFam = inSrchObj.includeWholeFam
        If btnCitation IsNot Nothing Then
            ' The citation button is checked only for active options.
            If mCitOptions.StartsWith("1:") Then
                btnCitation.Checked = True
            Else
                btnCitation.Checked = False
            End If
        End If

        ' Runs after the try block in every case, so block settings are never left suppressed.
        Me.noSetBlockSettings = False
        Me.SetBlockSettings()
        ' Only the top container pushes result settings into the shared SearchManager; opening a
        ' nested search does not overwrite them.
        If isTopContainer Then
            SearchAreaDialog.Default.SearchManager.AppendResId = inSrchObj.appendResultId
            SearchAreaDialog.Default.SearchManager.SaveResId = inSrchObj.saveResultId
            SearchAreaDialog.Default.SearchManager.SaveResName = inSrchObj.saveResultName
            SearchAreaDialog.Default.SearchManager.DateBehind = inSrchObj.dateBehind
        End If
        Return retVal
    End Function

    Private Sub SetBlockOpertator(ByVal inBlock As BaseBlock, ByVal op As String)
        ' A missing operator marks the first block: its operator is set to "and" but hidden and
        ' disabled, which matches GetSearch ignoring the first block's operator.
        If String.IsNullOrEmpty(op) Then
            inBlock.SetOperator("and")
            inBlock.SetOperatorText("")
            inBlock.SetOperatorEnabled(False)
        Else
            inBlock.SetOperator(op)
            inBlock.SetOperatorEnabled(True)
        End If
    End Sub

    ''' <summary>
    ''' The task block holds a WPF host, which Mono cannot load; made apart, so only a task
    ''' criterion needs it.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Shared Function NewTaskBlock() As BaseBlock
        Return New SBTask
    End Function

    ''' <summary>
    ''' Matches the type code case-insensitively. Several codes share a block class; for example,
    ''' all the date codes open an SBPeriod. An empty or unknown code throws.
    ''' </summary>
    Private Function GetBlockFromSearchType(ByVal inField As Search.Field) As BaseBlock
        Dim bl As BaseBlock = Nothing
        Dim type As String = ContFinal.GetTypeFromXML(inField.xmlCond)

        Select Case type.ToLower
            Case "cc"
                bl = New dlg2search.SBCountry
            Case "ft"
                bl = New dlg2search.SBPhrase
            Case "ftfp"
                bl = New dlg2search.SBPhrase
            Case "ass"
                bl = New dlg2search.SBApplicant
            Case "assorg"
                bl = New dlg2search.SBApplicant
            Case "inv"
                bl = New dlg2search.SBInventor
            Case "ipc"
                bl = New SBIPC
            Case "kd"
                bl = New dlg2search.SBKindOfDoc
            Case "ls"
                bl = New dlg2search.SBLegalStatus
            Case "pubdat"
                bl = New dlg2search.SBPeriod
            Case "filed"
                bl = New dlg2search.SBPeriod
            Case "priodat"
                bl = New dlg2search.SBPeriod
            Case "first"
                bl = New dlg2search.SBPeriod
            Case "fstgrantdat"
                bl = New dlg2search.SBPeriod
            Case "famdat"
                bl = New dlg2search.SBPeriod
            Case "memdat"
                bl = New dlg2search.SBPeriod
            Case "pp"
                bl = New dlg2search.SBPeriod
            Case "sgt"
                bl = New dlg2search.SBPublicSegment
            Case "resset"
                bl = New dlg2search.SBResultSet
            Case "lseval"
                bl = New dlg2search.SBLegalStatusEval
            Case "ressetcomp"
                bl = New dlg2search.SBTMPResultSet
            Case "doccmt"
                bl = New dlg2search.SBDocComment
            Case "netcmt"
                bl = New dlg2search.SBFamComment
            Case "addfldpub"
                bl = New dlg2search.SbAddFieldPub
            Case "fterms"
                bl = New SBIPC
            Case "ipc7"
                bl = New SBIPC
            Case "cmt"
                bl = New SBComment
            Case "ev"
                bl = New SBEvaluation
            Case "addfld"
                bl = New SBAdditionalField
            Case "patentunit"
                bl = New SBpatentunit
            Case "tasksearch"
                bl = NewTaskBlock()
        End Select

        If bl Is Nothing Then
            Throw New Exception("unknown searchtype: " + type)
        End If
        Return bl
    End Function

    ''' <summary>
    ''' Returns the "val" attribute of the root element. Any failure is reported and yields an empty
    ''' string, which GetBlockFromSearchType rejects.
    ''' </summary>
    Public Shared Function GetTypeFromXML(ByVal inXML As String) As String
        Dim retVal As String = ""
        Try
            Dim doc As New Xml.XmlDocument
            doc.XmlResolver = Nothing
            doc.LoadXml(inXML)
            retVal = doc.FirstChild.Attributes("val").Value
        Catch ex As Exception
            ErrorReporting.reportError(ex)
            retVal = ""
        End Try
        Return retVal
    End Function

    Private Sub ContFinal_PreDragDrop(ByVal sender As Object, ByRef data As Object, ByRef cancel As Boolean) Handles MyBase.PreDragDrop
        ' The dragged payload is the search as built without validation, so incomplete blocks can
        ' still be dragged.
        SearchIO.PrepareDragDrop(GetSearchObject(True), data)
    End Sub

    ''' <summary>
    ''' Reports the current, unvalidated contents rather than the stored search.
    ''' </summary>
    Public Function MakeSearchReport() As String
        Dim sObj As SearchObject = GetSearchObject(True)
        Return CreateSearchReport(sObj)
    End Function
    Public Function CreateSearchReport(ByVal sObj As SearchObject) As String
        Dim s As String = ""
        AddSearchText(sObj, s, 0)
        Return s
    End Function
    ''' <summary>
    ''' Indents by three spaces per level, with fields one level deeper than their search's heading.
    ''' Nested searches are framed by dashed lines under their operator. A blank or missing name is
    ''' replaced by "Search" on the object itself.
    ''' </summary>
    Private Sub AddSearchText(ByVal sObj As SearchObject, ByRef txt As String, ByVal lvl As Integer, Optional ByVal inOp As String = "")
        Dim sl As New Common.Collections.SortedObjectList(sObj.fields.Values, "pos", Common.Collections.SortedObjectList.AttributeType.field)
        Dim f As Search.Field = sl.First
        Dim op As String = ""

        If sObj.name Is Nothing Then sObj.name = ""
        If sObj.name.Trim.Length = 0 Then sObj.name = "Search"
        ' At level 0 an unnamed search gives "- Search:", and at level 1 the same heading starts
        ' with three spaces.
        txt &= StrDup(lvl * 3, Convert.ToChar(32)) & "- " & op & sObj.name & ":"
        txt &= Environment.NewLine
        While f IsNot Nothing
            If f.isSubSearch Then
                txt &= StrDup((lvl + 1) * 3, Convert.ToChar(32))
                txt &= f.op
                txt &= Environment.NewLine
                txt &= StrDup((lvl + 1) * 3, Convert.ToChar(32))
                txt &= "-----------"
                txt &= Environment.NewLine
                If f.subSearchObj IsNot Nothing Then AddSearchText(f.subSearchObj, txt, lvl + 1, f.op)
                txt &= StrDup((lvl + 1) * 3, Convert.ToChar(32))
                txt &= "-----------"
                txt &= Environment.NewLine
            Else
                If f.op.Length > 0 Then
                    txt &= StrDup((lvl + 1) * 3, Convert.ToChar(32)) & f.op & Environment.NewLine
                End If
                txt &= StrDup((lvl + 1) * 3, Convert.ToChar(32))
                ' Full-text first-page conditions use their own formatter; every other type goes
                ' through FieldToText.
                If ContFinal.GetTypeFromXML(f.xmlCond).ToString = "ftfp" Then
                    txt &= SearchFieldParser.FullTextFP(f.xmlCond, True, False)
                Else
                    txt &= SearchFieldParser.FieldToText(f.xmlCond, False)
                End If
                txt &= Environment.NewLine
            End If
            f = sl.Next
        End While
    End Sub
    ''' <summary>
    ''' Minimiert alle Blöcke
    ''' </summary>
    Public Sub MinimizeAll()
        MinimizeAllblocks(Me)
    End Sub

    ''' <summary>
    ''' Minimiert alle Blöcke
    ''' </summary>
    Private Sub MinimizeAllblocks(ByVal cont As ContFinal)
        ' Only search blocks are minimized; nested containers are not minimized themselves, but
        ' their blocks are reached through recursion.
        Dim sl As Common.Collections.SortedObjectList = cont.GetBlockList(0)
        Dim b As BaseBlock = sl.First
        While b IsNot Nothing
            If TypeOf b Is BaseSearchBlock Then
                b.Minimize()
            ElseIf TypeOf b Is ContFinal Then
                MinimizeAllblocks(b)
            End If
            b = sl.Next
        End While
    End Sub

    Public Sub ClearAllSimpleBlocks(ByVal cont As ContFinal)
        ' Only simple blocks that sit directly in this container's Controls are cleared.
        For Each Blck As Control In Me.Controls
            If TypeOf Blck Is BaseSimpleSearchBlock Then
                Dim ssb As BaseSimpleSearchBlock = DirectCast(Blck, BaseSimpleSearchBlock)
                ssb.ClearBlock()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Enables Container
    ''' </summary>
    Public Overrides Sub Enable()
        ' An opened search stays disabled unless it is invisible (unnamed) or the user's
        ' permission level is above 1. Not applies to isVisible only.
        If Me.meOpenedSearchObject IsNot Nothing Then
            If Not Me.meOpenedSearchObject.isVisible Or Me.meOpenedSearchObject.pms(MeGlob.Glob.User.Id) > 1 Then
                MyBase.Enable()
            End If

        Else
            MyBase.Enable()
        End If
    End Sub

    Private Function GetCitationSearch(ByVal e1 As SearchBase) As SearchBase
        ' With citations active, the search is wrapped in a CitationOperator inside an
        ' IsolatedSearch, and full family is set when the operator already requests it or the
        ' container does.
        If Me.btnCitation IsNot Nothing AndAlso btnCitation.Checked Then
            Dim cOp As New CitationOperator()
            cOp.Search = e1
            cOp.Options = mCitOptions
            cOp.FullFamily = cOp.FullFamily Or Me.IncludeWholeFam
            Return New IsolatedSearch(cOp)
        Else
            ' Otherwise the result is always an IsolatedSearch. An existing one keeps its own
            ' full-family flag, combined with the container's.
            Dim iSearch As IsolatedSearch = TryCast(e1, IsolatedSearch)
            If iSearch Is Nothing Then
                iSearch = New IsolatedSearch(e1)
                iSearch.FullFamily = Me.IncludeWholeFam
            Else
                iSearch.FullFamily = iSearch.FullFamily Or Me.IncludeWholeFam
            End If
            Return iSearch
        End If
    End Function

End Class
