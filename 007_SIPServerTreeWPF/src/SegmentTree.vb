' Keeps a WPF tree of segment view models built by SegmentTreeBuilder, whose SgtViewList
' dictionary (id to view model) backs every lookup, and runs folder commands against it. Assign,
' add, move and delete run on background threads: each calls the server first, then patches the
' tree locally and refreshes folder counts through a GetCount XML request. The id list m_selList,
' with the AssignDisableAll and SelectDisableAll flags, decides which nodes are shown, expanded
' and coloured blue; SetSegmentSelection re-applies that state to the whole tree. RebuildLocalTree
' clears m_SegmentTreeReady and sets it again on its worker thread, and GetTopSgtId and
' GetPubNodeList poll that flag before reading the tree.
Imports System.Windows
Imports System.Windows.Media
Imports Common
Imports Common.Dialogs
Imports WPFCommon
Imports VelneZa
Imports Common.Exceptions
Imports System.Threading
Imports Common.Data.XML

Public Class SegmentTree
    Inherits BaseViewModel

    ''' <summary>
    ''' Raised whenever the tree is replaced or a node's data, selection or default changes, so
    ''' listeners can refresh from SegmentList.
    ''' </summary>
    Public Event SegmentListChanged()
    ''' <summary>
    ''' Raised after a move, delete or paste with the segment the view should focus: the moved
    ''' folder, the deleted folder's parent, or a fresh view model of the pasted copy.
    ''' </summary>
    Public Event FolderCommandCompleted(ByVal sgt As SegmentViewModel)
    ''' <summary>
    ''' Ids expanded on the assign side by EnableAllSegs, but only while AssignDisableAll is False;
    ''' SelectExpandedList does the same for the select side.
    ''' </summary>
    Public AssignExpandedList As New List(Of Int64)
    Public SelectExpandedList As New List(Of Int64)

    ''' <summary>
    ''' Holds the SgtViewList dictionary and the flat SgtList. RebuildLocalTree swaps in a new
    ''' builder, so any reference taken from the old one becomes stale.
    ''' </summary>
    Private m_SgtTreeBuilder As New SegmentTreeBuilder

    ''' <summary>
    ''' A reused buffer. GetListOfAllSegments clears and refills this same instance, so a list
    ''' returned earlier changes on the next call.
    ''' </summary>
    Private m_allSegmentList As New List(Of SegmentViewModel)
    ''' <summary>
    ''' A reused buffer with the same sharing rule, filled by GetListOfCheckedSegments.
    ''' </summary>
    Private m_checkedSegmentList As New List(Of SegmentViewModel)


    ''' <summary>
    ''' Ids to show in blue. MarkSuperParents adds to it, the unmark routines remove from it, and
    ''' SetSegmentSelection reads it.
    ''' </summary>
    Private m_selList As New List(Of Int64)
    Private m_TreeVisibility As Visibility = Visibility.Visible
    Public Property TreeVisibility() As Visibility
        Get
            Return m_TreeVisibility
        End Get
        Set(ByVal value As Visibility)
            m_TreeVisibility = value
            OnPropertyChanged("TreeVisibility")
        End Set
    End Property
    ''' <summary>
    ''' False from the start of RebuildLocalTree until RebuildTree finishes. GetTopSgtId and
    ''' GetPubNodeList sleep on it.
    ''' </summary>
    Private m_SegmentTreeReady As Boolean = False
    Public ReadOnly Property SegmentTreeReady() As Boolean
        Get
            Return m_SegmentTreeReady
        End Get
    End Property
#Region "Properties"

    Private m_segmentList As New ThreadsafeObservableCollection(Of SegmentViewModel)
    ''' <summary>
    ''' The setter replaces the whole collection and raises both PropertyChanged and
    ''' SegmentListChanged. Adding to or removing from the collection does not raise
    ''' SegmentListChanged.
    ''' </summary>
    Public Property SegmentList() As ThreadsafeObservableCollection(Of SegmentViewModel)
        Get
            Return m_segmentList
        End Get
        Set(ByVal value As ThreadsafeObservableCollection(Of SegmentViewModel))
            m_segmentList = value
            OnPropertyChanged("SegmentList")
            RaiseEvent SegmentListChanged()
        End Set
    End Property

    ''' <summary>
    ''' The segment picked for a plain copy. PasteSegment reads it and clears it after a paste.
    ''' </summary>
    Private m_SegmentToCopy As SegmentViewModel = Nothing
    Public Property SegmentToCopy() As SegmentViewModel
        Get
            Return m_SegmentToCopy
        End Get
        Set(ByVal value As SegmentViewModel)
            m_SegmentToCopy = value
            OnPropertyChanged("SegmentToCopy")
        End Set
    End Property

    ''' <summary>
    ''' The segment picked for a structure copy, used and cleared by PasteStructSegment.
    ''' </summary>
    Private m_SegmentStructToCopy As SegmentViewModel = Nothing
    Public Property SegmentStructToCopy() As SegmentViewModel
        Get
            Return m_SegmentStructToCopy
        End Get
        Set(ByVal value As SegmentViewModel)
            m_SegmentStructToCopy = value
            OnPropertyChanged("SegmentStructToCopy")
        End Set
    End Property

    ''' <summary>
    ''' When True, DisableAllSegs collapses the assign side of every node, and only ids in m_selList
    ''' are made visible again by SelectSgt.
    ''' </summary>
    Private m_AssignDisableAll As Boolean = False

    Public Property AssignDisableAll() As Boolean
        Get
            Return m_AssignDisableAll
        End Get
        Set(ByVal value As Boolean)
            m_AssignDisableAll = value
            OnPropertyChanged("AssignDisableAll")
        End Set
    End Property

    ''' <summary>
    ''' Same rule as AssignDisableAll, applied to the select side.
    ''' </summary>
    Private m_SelectDisableAll As Boolean = False

    Public Property SelectDisableAll() As Boolean
        Get
            Return m_SelectDisableAll
        End Get
        Set(ByVal value As Boolean)
            m_SelectDisableAll = value
            OnPropertyChanged("SelectDisableAll")
        End Set
    End Property
#End Region


#Region "Build Tree Functions"

    ''' <summary>
    ''' Shows a single placeholder row at once, then builds the real tree on a worker thread. Until
    ''' that finishes, SegmentTreeReady is False and SegmentList holds only the placeholder.
    ''' </summary>
    Public Sub RebuildLocalTree()
        m_SegmentTreeReady = False

        Dim sgt As New SegmentViewModel
        sgt.SegmentModel.Name = "Loading information ..."
        SegmentList = New ThreadsafeObservableCollection(Of SegmentViewModel)
        SegmentList.Add(sgt)

        ' The worker is started here and never joined. Callers that need the finished tree must
        ' poll m_SegmentTreeReady, as GetTopSgtId and GetPubNodeList do.
        Dim _thread As New Thread(Sub() THREAD_RebuildLocalTree())
        _thread.Name = "RebuildLocalTree"
        _thread.Start()
    End Sub

    Private Sub THREAD_RebuildLocalTree()
        Try
            ' The field is assigned only after the builder is constructed. If fetching or building
            ' throws, the catch rebuilds from whichever builder is current, so the placeholder is
            ' still replaced and the ready flag is set.
            m_SgtTreeBuilder = New SegmentTreeBuilder(SegmentFunctions.SipServerSegmentList)
            RebuildTree()
        Catch ex As Exception
            RebuildTree()
        End Try
    End Sub

    ''' <summary>
    ''' Treats an empty list, or a lone entry with Id 0 such as the placeholder, as not built yet,
    ''' and rebuilds synchronously from the current builder.
    ''' </summary>
    Public Sub BuildTreeIfEmpty()
        If SegmentList.Count = 0 OrElse (SegmentList.Count = 1 AndAlso SegmentList(0).Id = 0) Then
            Me.RebuildTree()
        End If
    End Sub

    ''' <summary>
    ''' The order matters: SetSegmentSelection and SetTaskSelection work on the builder's
    ''' SgtViewList, so the view-model tree is produced first. The ready flag is set before
    ''' selection is applied.
    ''' </summary>
    Public Sub RebuildTree()
        SegmentList = m_SgtTreeBuilder.GetViewModelTree()
        m_SegmentTreeReady = True
        SetSegmentSelection()

        ' Task highlighting is applied only when the login started in task-project mode.
        If User.Login.StartMode = User.InavStartType.TaskProject Then
            SetTaskSelection()
        End If
    End Sub

    ''' <summary>
    ''' First resets every node to regular weight with both sides collapsed. Then, for each folder
    ''' id of the active task that is in the tree, sets bold and expands all of its ancestors. The
    ''' folder itself is not expanded.
    ''' </summary>
    Public Sub SetTaskSelection()
        If Not m_SgtTreeBuilder Is Nothing Then

            For Each item In m_SgtTreeBuilder.SgtViewList.Values

                item.FontWeight = Windows.FontWeights.Regular

                item.SelectExpanded = False
                item.AssignExpanded = False
            Next

            'CTS View Selection
            If Tasks.TaskManager.ActiveTask IsNot Nothing Then
                For Each tskFolder In CType(Tasks.TaskManager.ActiveTask, VelneZa.Tasks.Task).Folders
                    If m_SgtTreeBuilder.SgtViewList.ContainsKey(tskFolder) Then
                        m_SgtTreeBuilder.SgtViewList(tskFolder).FontWeight = Windows.FontWeights.Bold
                        Dim currSgt As Int64 = m_SgtTreeBuilder.SgtViewList(tskFolder).SegmentModel.ParId

                        ' Climbs through ParId until an id is no longer in SgtViewList. For
                        ' example, with task folder 7 under 3 under 1, and 1's parent not in the
                        ' tree, folders 3 and 1 are expanded.
                        While m_SgtTreeBuilder.SgtViewList.ContainsKey(currSgt)
                            'Expand Assign selection
                            m_SgtTreeBuilder.SgtViewList(currSgt).AssignExpanded = True

                            'Expand Select selection
                            m_SgtTreeBuilder.SgtViewList(currSgt).SelectExpanded = True

                            'Increase to next layer
                            currSgt = m_SgtTreeBuilder.SgtViewList(currSgt).SegmentModel.ParId
                        End While
                    End If
                Next
            End If
        End If
    End Sub

#End Region

#Region "Details"
    ''' <summary>
    ''' Returns False at once if sgtId is not in the tree. On success, only the title, comment and
    ''' description, and search id are written into the local model. The user, filter, family, mail
    ''' and critical-search values reach only the server call. SegmentListChanged is raised only
    ''' when the result is True.
    ''' </summary>
    Public Function SetSegmentDetails(ByVal sgtId As Int64, ByVal userChanged As Boolean, ByVal titleChanged As Boolean, ByVal cmtDscChanged As Boolean, ByVal filterChanged As Boolean, _
                                      ByVal searchChanged As Boolean, ByVal famObs As Boolean, ByVal title As String, ByVal mailFlag As Boolean, ByVal cmt As String, ByVal dsc As String, ByVal filterId As Int64, _
                                      ByVal searchId As Int64, ByVal isCriticalSearch As Boolean, Optional ByVal obsUsrId As Int64 = 0, Optional ByRef errMsg As String = "") As Boolean

        If m_SgtTreeBuilder.SgtViewList.ContainsKey(sgtId) Then
            Dim _obj As SegmentViewModel = GetSegment(sgtId)
            Dim sgt As SegmentModel
            If Not _obj Is Nothing Then sgt = _obj.SegmentModel Else Return False
            ' Holds the server result for ids of 100000000 or more. Lower ids skip the server
            ' call and only the local model is updated.
            Dim isAllSuccessfully As Boolean = True

            'If I start(change) a local segment I do not call the server (which will fail because the local segm. do not exist at the server side).
            If sgtId >= 100000000 Then
                ' The server takes one flag for name, comment and description, so the two local
                ' flags are merged here.
                Dim nameOrCmtOrDscChanged As Boolean = titleChanged Or cmtDscChanged
                isAllSuccessfully = SegmentFunctions.SetSegmentDetails(sgtId, userChanged, nameOrCmtOrDscChanged, filterChanged, searchChanged, famObs, mailFlag, title, cmt, dsc, filterId, searchId, obsUsrId, isCriticalSearch, errMsg)
            End If


            ' If the server call fails, the local model is left unchanged, and errMsg carries
            ' whatever the server function put into it.
            If isAllSuccessfully Then
                If titleChanged Then sgt.Name = title

                If cmtDscChanged Then
                    sgt.Description = dsc
                    sgt.Comment = cmt
                End If

                If searchChanged Then sgt.SearchId = searchId

                RaiseEvent SegmentListChanged()
            End If

            Return isAllSuccessfully
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Replaces the selection with a copy of lst, and Nothing leaves it empty. Nothing is redrawn
    ''' until SetSegmentSelection runs.
    ''' </summary>
    Public Sub SetSelList(ByVal lst() As Int64)
        m_selList.Clear()
        If Not lst Is Nothing Then
            For Each sgtId In lst
                m_selList.Add(sgtId)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Runs in three passes whose order matters: reset every node to visible and black and
    ''' re-expand the remembered ids; collapse the sides whose DisableAll flag is set; then re-show
    ''' and colour each selected id. SegmentListChanged is raised only when the selection is not
    ''' empty.
    ''' </summary>
    Public Sub SetSegmentSelection()
        EnableAllSegs()
        DisableAllSegs()

        If m_selList.Count <> 0 Then

            ' An exception in one SelectSgt call is reported and stops the remaining ids for this
            ' pass.
            Try
                For Each sgtId In m_selList
                    SelectSgt(sgtId)
                Next
            Catch ex As Exception
                Common.Diagnostics.ErrorReporting.ReportError(ex)
            End Try
            RaiseEvent SegmentListChanged()
        End If
    End Sub

    ''' <summary>
    ''' Only adds expansion from the remembered lists and never collapses a node, so expansion from
    ''' earlier passes survives.
    ''' </summary>
    Private Sub EnableAllSegs()
        For Each item In m_SgtTreeBuilder.SgtViewList.Values
            item.AssignVisibility = Visibility.Visible
            item.SelectVisibility = Visibility.Visible
            item.AssignForeColor = Brushes.Black
            item.SelectForeColor = Brushes.Black
        Next

        If Not AssignDisableAll Then
            For Each sgtId In AssignExpandedList
                If m_SgtTreeBuilder.SgtViewList.ContainsKey(sgtId) Then m_SgtTreeBuilder.SgtViewList(sgtId).AssignExpanded = True
            Next
        End If

        If Not SelectDisableAll Then
            For Each sgtId In SelectExpandedList
                If m_SgtTreeBuilder.SgtViewList.ContainsKey(sgtId) Then m_SgtTreeBuilder.SgtViewList(sgtId).SelectExpanded = True
            Next
        End If




    End Sub

    ''' <summary>
    ''' Collapses all nodes on a side only when that side's DisableAll flag is True; otherwise the
    ''' state left by EnableAllSegs stands.
    ''' </summary>
    Private Sub DisableAllSegs()
        For Each item In m_SgtTreeBuilder.SgtViewList.Values

            If AssignDisableAll Then
                item.AssignVisibility = Windows.Visibility.Collapsed
                item.AssignForeColor = Brushes.Black

            End If

            If SelectDisableAll Then
                item.SelectVisibility = Windows.Visibility.Collapsed
                item.SelectForeColor = Brushes.Black
            End If
        Next
    End Sub

    ''' <summary>
    ''' Ids not in the tree are ignored. A selected node is un-hidden and expanded only on a side
    ''' whose DisableAll flag is set, but it is coloured blue on both sides. The blue colour is what
    ''' ContainsBlueMarkedChild tests for.
    ''' </summary>
    Private Sub SelectSgt(ByVal id As Int64)
        If m_SgtTreeBuilder.SgtViewList.ContainsKey(id) Then
            If AssignDisableAll Then
                m_SgtTreeBuilder.SgtViewList(id).AssignVisibility = Windows.Visibility.Visible
                m_SgtTreeBuilder.SgtViewList(id).AssignExpanded = True

            End If

            If SelectDisableAll Then
                m_SgtTreeBuilder.SgtViewList(id).SelectVisibility = Windows.Visibility.Visible
                m_SgtTreeBuilder.SgtViewList(id).SelectExpanded = True
            End If

            m_SgtTreeBuilder.SgtViewList(id).AssignForeColor = Brushes.Blue
            m_SgtTreeBuilder.SgtViewList(id).SelectForeColor = Brushes.Blue

        End If
    End Sub
#End Region


#Region "Assign / Deassign"

    ''' <summary>
    ''' With isFromThread True the work runs on the caller's thread and exceptions reach the caller.
    ''' Otherwise it runs on a new thread, where exceptions are only reported.
    ''' </summary>
    Public Sub AssignOrDeassignToSgt(ByVal sgt As SegmentViewModel, ByVal mIds() As Int32, ByVal isAssign As Boolean, ByVal isFromThread As Boolean)
        If isFromThread Then
            AssignMemIds(sgt, mIds, isAssign)
        Else
            Dim _tske1 As New ThreadStart(Sub() THREAD_AssignMemIds(sgt, mIds, isAssign))
            Dim _thread As New Thread(_tske1)
            _thread.Name = "AssignMemids"
            _thread.Start()

        End If
    End Sub

    Private Sub THREAD_AssignMemIds(ByVal sgt As SegmentViewModel, ByVal mIds() As Int32, ByVal isAssign As Boolean)
        Try
            AssignMemIds(sgt, mIds, isAssign)
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rejects folders with Pms below 2 before any server call, and does nothing for an empty id
    ''' array. The loading indicator stays visible only while the call runs, and Finally hides it
    ''' even if the call throws.
    ''' </summary>
    Public Sub AssignMemIds(ByVal sgt As SegmentViewModel, ByVal ids() As Int32, ByVal isAssign As Boolean)

        If sgt.SegmentModel.Pms < 2 Then
            SipDialog.Show(GlobModule.Glob4(2849), "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error)
            Return
        End If

        Dim strError As String = ""
        If ids.Length > 0 Then
            sgt.LoadingVisibility = Visibility.Visible
            Try

            Dim isAllSuccessfully As Boolean = False
            If isAssign Then
                ' strError is filled by the model's Assign or DeAssign and later handed to
                ' UpdateSegment, which parses it as a Semgents XML table of ids and counts.
                isAllSuccessfully = sgt.SegmentModel.Assign(User.Login.ActiveUser.Id, ids, strError)
            Else
                isAllSuccessfully = sgt.SegmentModel.DeAssign(User.Login.ActiveUser.Id, ids, strError)
            End If


            If isAllSuccessfully Then
                If isAssign Then
                    ' A successful assign marks this folder and its ancestors blue.
                    ' MarkSuperParents re-applies the selection itself.
                    MarkSuperParents(sgt.Id)
                Else
                    ' A successful deassign clears the blue colour from this folder and its whole
                    ' subtree, refreshes subtree counts, and clears ancestors that have no other
                    ' blue child. The selection is then re-applied.
                    sgt.AssignForeColor = Brushes.Black
                    sgt.SelectForeColor = Brushes.Black
                    UnmarkChildSegments(sgt)
                    UpdateChildSegments(sgt.Id)
                    UnmarkSuperParents(sgt.SegmentModel)
                    If Not m_selList Is Nothing AndAlso m_selList.Contains(sgt.SegmentModel.Id) Then m_selList.Remove(sgt.SegmentModel.Id)


                    SetSegmentSelection()
                End If
                ' Runs after either outcome is marked, so counts from the server result are merged
                ' into the matching models in the tree.
                UpdateSegment(sgt, strError)
            End If

            Finally
                sgt.LoadingVisibility = Visibility.Collapsed
            End Try
        End If
    End Sub
#End Region

#Region "Add"

    ''' <summary>
    ''' Adds a segment to the serversegment list and the tree
    ''' </summary>
    Public Sub AddSegment(ByVal sgt As SegmentViewModel, ByVal sgtName As String, ByVal isMemberbased As Boolean)
        ' Captures the dispatcher of the calling thread, so the worker can add the new node to the
        ' bound collections on that thread.
        m_AddDispatcher = System.Windows.Threading.Dispatcher.CurrentDispatcher
        Dim _tske1 As New ThreadStart(Sub() THREAD_AddServerSegment(sgt, sgtName, isMemberbased))
        Dim _thread As New Thread(_tske1)
        _thread.Name = "AddServerSegment"
        _thread.Start()

    End Sub

    Private m_AddDispatcher As System.Windows.Threading.Dispatcher

    Private Sub THREAD_AddServerSegment(ByVal inSgt As SegmentViewModel, ByVal newName As String, ByVal isMemberbased As Boolean)
        Try
            Dim newSgt As New SegmentModel
            ' The new folder is created with an empty description and comment under inSgt. newSgt
            ' is filled by the server function only when it reports success.
            If AddServerSegment(inSgt, inSgt.Id, newName, "", "", isMemberbased, newSgt) Then

                Dim newSgtVm As New SegmentViewModel
                newSgtVm.FromSipServerSegment(newSgt)
                Try
                    ' Invoke waits for the UI-thread insertion to finish. If the insertion throws,
                    ' it is reported and SegmentListChanged is still raised.
                    m_AddDispatcher.Invoke(New Forms.MethodInvoker(Sub() AddSegmentToTree(newSgtVm, inSgt.Id)), New Object() {})
                Catch ex As Exception
                    Common.Diagnostics.ErrorReporting.ReportError(ex)
                End Try

                RaiseEvent SegmentListChanged()
            End If
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Passes the parent's permission level to the server function along with the new folder's
    ''' data.
    ''' </summary>
    Private Function AddServerSegment(ByVal parSgt As SegmentViewModel, ByVal parId As Int64, ByVal txt As String, ByVal dsc As String, ByVal cmt As String, ByVal isMemberBased As Boolean, ByRef svrSgt As SegmentModel) As Boolean
        Return SegmentFunctions.AddServerSegment(parId, txt, dsc, cmt, svrSgt, isMemberBased, parSgt.SegmentModel.Pms)
    End Function

    ''' <summary>
    ''' Does nothing if the parent id is not in the tree. The dictionary entry is added only if
    ''' missing, so moving a node whose entry was removed by DeleteSegmentFromTree restores it.
    ''' </summary>
    Private Sub AddSegmentToTree(ByVal sgt As SegmentViewModel, ByVal parId As Int64)
        If m_SgtTreeBuilder.SgtViewList.ContainsKey(parId) Then
            m_SgtTreeBuilder.SgtViewList(parId).SegmentList.Add(sgt)
            If Not m_SgtTreeBuilder.SgtViewList.ContainsKey(sgt.Id) Then m_SgtTreeBuilder.SgtViewList.Add(sgt.Id, sgt)
        End If
    End Sub
#End Region

#Region "Move"
    ''' <summary>
    ''' Checks the move in a fixed order and stops at the first rule that fails: the folder is top
    ''' level, either folder is the garbage collector, the folder is the top My folder, a
    ''' family-based folder would go into a member-based one, or the target lies inside the folder.
    ''' Only when both folders have Pms of 4 or more and differ is the user asked; otherwise the
    ''' call silently does nothing.
    ''' </summary>
    Public Sub MoveServerSegmentAsync(ByVal sgtTarget As SegmentViewModel, ByVal sgtIdToMove As Int64)

        Dim sgtToMove As SegmentViewModel = Me.GetSegmentFast(sgtIdToMove)
        If sgtToMove Is Nothing = False Then
            ' Membership in the root collection marks a top-level folder.
            If Me.SegmentList.Contains(sgtToMove) Then
                MsgBox("Cannot move topmost folder.", MsgBoxStyle.Information)
                Return
            End If
            If sgtToMove.SegmentModel.IsGarbageCollector Then
                MsgBox("The Garbage Collector cannot be moved.", MsgBoxStyle.Information)
                Return
            End If
            If sgtTarget.SegmentModel.IsGarbageCollector Then
                MsgBox("Can't create folders in garbage collector. Please delete the folder.", MsgBoxStyle.Information)
                Return
            End If
            If sgtToMove.SegmentModel.IsTopMyFolder Then
                MsgBox(GlobModule.Glob4(2851), MsgBoxStyle.Information)
                Return
            End If

            ' Only family-based into member-based is refused here; moving a member-based folder
            ' under a family-based one passes.
            If sgtToMove.SegmentModel.IsMemBased = False And sgtTarget.SegmentModel.IsMemBased = True Then
                MsgBox(GlobModule.Glob4(2852), MsgBoxStyle.Information)
                Return
            End If

            ' Argument order matters: this asks whether the target is a descendant of the folder
            ' being moved.
            If Me.ContainsSgt(sgtToMove, sgtTarget) Then
                MsgBox(GlobModule.Glob4(2853), MsgBoxStyle.Information)
                Return
            End If

            'Ask User if he want to deassign from all parent folders 
            If sgtTarget.SegmentModel.Pms >= 4 And sgtToMove.SegmentModel.Pms >= 4 And sgtTarget.Id <> sgtToMove.Id Then

                Dim cap As String = String.Format("{0} {1}", GlobModule.Glob4(2836), GlobModule.Glob4(2595).ToLower)
                If SipDialog.Show(String.Format(GlobModule.Glob4(2475), sgtToMove.SegmentModel.Name, sgtTarget.SegmentModel.Name) & vbNewLine & vbNewLine & LngSelect.My.Resources.strings.deassignParentsOnMoveInfo, cap, Forms.MessageBoxButtons.YesNo, Forms.MessageBoxIcon.Question) = Forms.DialogResult.Yes Then

                    Dim _tske1 As New ThreadStart(Sub() THREAD_MoveServerSegment(sgtToMove.SegmentModel, sgtTarget.Id, True))
                    Dim _thread As New Thread(_tske1)
                    _thread.Name = "MoveServerSegment"
                    _thread.Start()

                End If

            End If

        End If

    End Sub
    ''' <summary>
    ''' Clears blue ancestors before the move, while ParId still points at the old chain. The old
    ''' parent id is captured for the same reason. The node is then moved in the tree, counts are
    ''' refreshed along the new chain and, when deassigning, the old chain, and the new parent is
    ''' expanded.
    ''' </summary>
    Private Sub THREAD_MoveServerSegment(ByVal sgtToMove As SegmentModel, ByVal newParId As Int64, ByVal bDeassignFromOldPar As Boolean)
        Try
            If bDeassignFromOldPar Then UnmarkSuperParents(sgtToMove)

            Dim oldPar As Int64 = sgtToMove.ParId
            If sgtToMove.MoveSegment(newParId, oldPar, bDeassignFromOldPar) Then
                Dim moveSegment As SegmentViewModel = Me.GetSegmentFast(sgtToMove.Id)
                If Not moveSegment Is Nothing Then

                    ' The old parent is passed explicitly because after MoveSegment the model's
                    ' ParId may already name the new parent.
                    DeleteSegmentFromTree(moveSegment, oldPar)
                    AddSegmentToTree(moveSegment, newParId)
                    UpdateParentSegments(newParId)
                    If bDeassignFromOldPar Then UpdateParentSegments(oldPar)

                End If

                ' A moved folder with a non-zero count makes its new ancestors blue, starting at
                ' the new parent.
                If sgtToMove.Count > 0 Then
                    MarkSuperParents(moveSegment.SegmentModel.ParId)


                End If

                Dim newSgt As SegmentViewModel = Me.GetSegmentFast(moveSegment.SegmentModel.ParId)
                newSgt.SelectExpanded = True
                newSgt.AssignExpanded = True

                RaiseEvent FolderCommandCompleted(moveSegment)
            End If
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A depth-first search that compares by reference and returns True when sgtToSearch is
    ''' anywhere below sgt, not sgt itself. For example, with A containing B containing C,
    ''' ContainsSgt(A, C) is True and ContainsSgt(C, A) is False.
    ''' </summary>
    Private Function ContainsSgt(ByVal sgt As SegmentViewModel, ByVal sgtToSearch As SegmentViewModel) As Boolean
        Dim bContainsSgt As Boolean = False
        For Each myFolder In sgt.SegmentList
            bContainsSgt = ContainsSgt(myFolder, sgtToSearch)
            If bContainsSgt Then
                Exit For
            Else
                If myFolder Is sgtToSearch Then
                    bContainsSgt = True
                    Exit For
                End If
            End If
        Next

        Return bContainsSgt

    End Function
#End Region

#Region "Delete"

    ''' <summary>
    ''' Top-level folders of the global tree are silently refused. The black border highlights the
    ''' folder while it waits, and the delete thread's Finally resets it to transparent.
    ''' </summary>
    Public Sub DeleteSegmentAsync(ByVal sgtToDel As SegmentViewModel)

        If GlobModule.GlobSegmentTree.SegmentList.Contains(sgtToDel) Then Exit Sub

        sgtToDel.SelectBorderBrush = Brushes.Black

        Dim cap As String = GlobModule.Glob4(2832) 'Löschen ordner
        If SipDialog.Show(GlobModule.Glob4(686) & sgtToDel.SegmentModel.Name & GlobModule.Glob4(687) & vbNewLine & vbNewLine & LngSelect.My.Resources.strings.deassignParentsOnDeleteInfo, cap, Forms.MessageBoxButtons.YesNo, Forms.MessageBoxIcon.Question) = Forms.DialogResult.Yes Then
            Dim _tske1 As New ThreadStart(Sub() THREAD_DeleteSegment(sgtToDel, True))
            Dim _thread As New Thread(_tske1)
            _thread.Name = "DeleteSegment"
            _thread.Start()
        End If

    End Sub
    ''' <summary>
    ''' Clears blue ancestors before the server delete, while the parent chain is still intact.
    ''' After a successful delete it removes the node, refreshes counts along the former parent
    ''' chain and along the first garbage-collector folder's chain, and reports the parent. Thread
    ''' abort and interrupt are swallowed, permission errors are shown, and other errors are
    ''' reported.
    ''' </summary>
    Private Sub THREAD_DeleteSegment(ByVal sgtToDel As SegmentViewModel, ByVal DeassignParents As Boolean)
        Try
            If DeassignParents Then UnmarkSuperParents(sgtToDel.SegmentModel)

            If sgtToDel.SegmentModel.DeleteServerSegment(DeassignParents) Then
                DeleteSegmentFromTree(sgtToDel)
                UpdateParentSegments(sgtToDel.SegmentModel.ParId)

                ' Only the first segment flagged IsGarbageCollector, in dictionary order, is
                ' refreshed.
                For Each item In m_SgtTreeBuilder.SgtViewList
                    Dim sgt As SegmentViewModel = item.Value
                    If sgt.SegmentModel.IsGarbageCollector Then
                        UpdateParentSegments(sgt.SegmentModel.Id)
                        Exit For
                    End If
                Next

                Dim newsgt As SegmentViewModel = Me.GetSegmentFast(sgtToDel.SegmentModel.ParId)
                RaiseEvent FolderCommandCompleted(newsgt)

            End If
        Catch ex As ThreadAbortException
            'Thread will be aborted
        Catch ex As ThreadInterruptedException
            'Thread will be aborted
        Catch ex As SipNoPermissionException
            SipDialog.Show(ex.Message, "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error)
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        Finally
            sgtToDel.SelectBorderBrush = Brushes.Transparent
        End Try
    End Sub

    ''' <summary>
    ''' An oldParId of -1 means the model's current ParId is used. Nothing happens unless the parent
    ''' is known and holds this exact instance. Only this node's dictionary entry is removed;
    ''' entries for its descendants stay in SgtViewList.
    ''' </summary>
    Public Sub DeleteSegmentFromTree(ByVal sgt As SegmentViewModel, Optional ByVal oldParId As Int64 = -1)
        Dim parId As Int64
        If oldParId <> -1 Then
            parId = oldParId
        Else
            parId = sgt.SegmentModel.ParId
        End If

        If m_SgtTreeBuilder.SgtViewList.ContainsKey(parId) Then
            If m_SgtTreeBuilder.SgtViewList(parId).SegmentList.Contains(sgt) Then
                m_SgtTreeBuilder.SgtViewList(parId).SegmentList.Remove(sgt)
                If m_SgtTreeBuilder.SgtViewList.ContainsKey(sgt.Id) Then
                    m_SgtTreeBuilder.SgtViewList.Remove(sgt.Id)
                    ' Forces a reload from SipServerSegmentList for this id. Because this node's
                    ' entry was just removed, only returned segments still in the tree are
                    ' updated.
                    UpdateSegment(sgt, "", True)
                End If
            End If
        End If
    End Sub
#End Region

#Region "Mark"
    ''' <summary>
    ''' Adds startId and each ancestor to m_selList without duplicates, then redraws. The climb
    ''' stops at an id of 0 or below, at an id not in the tree, or right after adding a folder
    ''' flagged IsTopNtwFolder. For example, 42 with parent 17, where 17 is the top network folder,
    ''' adds 42 and 17.
    ''' </summary>
    Private Sub MarkSuperParents(ByVal startId As Int64)
        If Not m_selList Is Nothing Then
            Dim id As Int64 = startId
            While id > 0
                If Not m_selList.Contains(id) Then m_selList.Add(id)
                Dim model As SegmentViewModel = Me.GetSegmentFast(id)
                If Not model Is Nothing Then
                    id = model.SegmentModel.ParId
                    If model.SegmentModel.IsTopNtwFolder Then id = 0
                Else
                    id = 0
                End If
            End While
            SetSegmentSelection()
        End If
    End Sub

    ''' <summary>
    ''' Climbs from the child's parent and, at each level, stops as soon as that parent has another
    ''' blue child. Otherwise it colours the parent black, drops it from m_selList and moves up. The
    ''' child itself is not changed, and the caller must redraw.
    ''' </summary>
    Public Sub UnmarkSuperParents(ByVal anyChildSgt As SegmentModel)

        Dim parSgtModel As SegmentModel = anyChildSgt
        While m_SgtTreeBuilder.SgtViewList.ContainsKey(parSgtModel.ParId)
            ' The excluded id is always the original child's. At higher levels this still works,
            ' because the lower parent was just turned black and is no longer counted.
            If ContainsBlueMarkedChild(m_SgtTreeBuilder.SgtViewList(parSgtModel.ParId), anyChildSgt.Id) Then
                'Dont mark blue as soon as one child is marked already (or unmarks the blue marking of the child being currently unmarked).
                Exit While
            Else
                m_SgtTreeBuilder.SgtViewList(parSgtModel.ParId).AssignForeColor = Brushes.Black
                m_SgtTreeBuilder.SgtViewList(parSgtModel.ParId).SelectForeColor = Brushes.Black
                If Not m_selList Is Nothing AndAlso m_selList.Contains(parSgtModel.ParId) Then m_selList.Remove(parSgtModel.ParId)

                parSgtModel = m_SgtTreeBuilder.SgtViewList(parSgtModel.ParId).SegmentModel
            End If
        End While

    End Sub

    ''' <summary>
    ''' Compares brushes by reference, which works because marking code always assigns the shared
    ''' Brushes.Blue instance; any other blue brush would not count.
    ''' </summary>
    Private Function ContainsBlueMarkedChild(ByVal sgtPar As SegmentViewModel, ByVal excludeChildId As Int64) As Boolean
        For Each ch In sgtPar.SegmentList
            If ch.Id <> excludeChildId And (ch.AssignForeColor Is Brushes.Blue Or ch.SelectForeColor Is Brushes.Blue) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Recursively clears the whole subtree to black and removes each descendant from m_selList.
    ''' The node passed in is not changed.
    ''' </summary>
    Private Sub UnmarkChildSegments(ByVal sgt As SegmentViewModel)
        For Each item In sgt.SegmentList
            item.AssignForeColor = System.Windows.Media.Brushes.Black
            item.SelectForeColor = System.Windows.Media.Brushes.Black
            If Not m_selList Is Nothing AndAlso m_selList.Contains(item.SegmentModel.Id) Then m_selList.Remove(item.SegmentModel.Id)
            UnmarkChildSegments(item)
        Next
    End Sub
#End Region


#Region "Update Segment Model"
    ''' <summary>
    ''' With forceUpdate the segments come from SipServerSegmentList for this id; otherwise they are
    ''' parsed from the assign or deassign result string.
    ''' </summary>
    Private Sub UpdateSegment(ByVal seg As SegmentViewModel, ByVal resStrFromAssignOrDeassign As String, Optional ByVal forceUpdate As Boolean = False)

        Dim lstToUpdate As Dictionary(Of Int64, SegmentModel)
        If forceUpdate Then
            lstToUpdate = SegmentFunctions.SipServerSegmentList(seg.Id)
        Else
            lstToUpdate = CreateSegmentList(resStrFromAssignOrDeassign)
        End If

        UpdateSegmentModels(lstToUpdate)

    End Sub

    ''' <summary>
    ''' Nothing is ignored, and ids not in the tree are skipped. Each remaining model is merged
    ''' through its UpdateSegment, not replaced.
    ''' </summary>
    Public Sub UpdateSegmentModels(ByVal sgtLst As Dictionary(Of Int64, SegmentModel))
        If sgtLst Is Nothing = False Then
            For Each sgt In sgtLst.Values
                Dim sgtVm As SegmentViewModel = Me.GetSegment(sgt.Id)
                If sgtVm Is Nothing = False Then sgtVm.SegmentModel.UpdateSegment(sgt)
            Next
        End If


    End Sub

    ''' <summary>
    ''' Reads rows of the table named exactly as written here, taking only sgtid and count into each
    ''' new model. Invalid XML, a missing table or any exception returns an empty dictionary. A
    ''' repeated sgtid makes Add throw, so the whole result is discarded.
    ''' </summary>
    Public Function CreateSegmentList(ByVal inXml As String) As Dictionary(Of Int64, SegmentModel)
        Dim xml As New Manager(inXml)
        Dim sgtList As New Dictionary(Of Int64, SegmentModel)
        Try

            If xml.IsValid Then
                If xml.SetTable("Semgents") Then
                    While xml.Next
                        Dim sgt As New SegmentModel(xml.ValNum("sgtid"), 0, 0, xml.ValNum("count"))
                        sgtList.Add(sgt.Id, sgt)
                    End While
                End If

            End If
        Catch ex As Exception
            Return New Dictionary(Of Int64, SegmentModel)
        End Try


        Return sgtList
    End Function

    ''' <summary>
    ''' Refreshes counts for parid and all of its ancestors. Every exception, including a repeated
    ''' id in the chain, is swallowed.
    ''' </summary>
    Public Sub UpdateParentSegments(ByVal parid As Int64)
        Try
            Dim updIDList As New Dictionary(Of Int64, String)
            GetParentIDs(parid, updIDList)
            UpdateSegmentsCount(updIDList)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Adds ids from parid upward until an id is not in the tree. For example, 17 with parent 5,
    ''' then 1, then 0 not in the tree, yields 17, 5 and 1.
    ''' </summary>
    Private Sub GetParentIDs(ByVal parid As Int64, ByRef parIDList As Dictionary(Of Int64, String))

        Dim parSgt As SegmentViewModel = GetSegmentFast(parid)
        If Not parSgt Is Nothing Then
            parIDList.Add(parid, parSgt.SegmentModel.Name)
            Me.GetParentIDs(parSgt.SegmentModel.ParId, parIDList)
        End If

    End Sub

    ''' <summary>
    ''' Unlike UpdateParentSegments, parId itself is not included: only its descendants are counted.
    ''' </summary>
    Private Sub UpdateChildSegments(ByVal parId As Int64)
        Try
            Dim updIDList As New Dictionary(Of Int64, String)
            GetChildIDs(parId, updIDList)
            UpdateSegmentsCount(updIDList)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' A depth-first walk over the view-model children. The names stored as values are not used by
    ''' the request.
    ''' </summary>
    Private Sub GetChildIDs(ByVal parId As Int64, ByRef childIDList As Dictionary(Of Int64, String))
        Dim sgt As SegmentViewModel = GetSegmentFast(parId)
        If Not sgt Is Nothing Then
            For Each child In sgt.SegmentList
                childIDList.Add(child.Id, child.SegmentModel.Name)
                Me.GetChildIDs(child.Id, childIDList)
            Next
        End If
    End Sub


    ''' <summary>
    ''' Skips the server call for an empty list. Each id in the reply is looked up in the tree, and
    ''' both callers swallow any exception raised here.
    ''' </summary>
    Private Sub UpdateSegmentsCount(ByVal sgtIDList As Dictionary(Of Int64, String))
        If sgtIDList.Count > 0 Then

            Dim resStr As String = ""
            If RequestFolderCount(User.Login.ActiveUser.Id, sgtIDList, resStr) Then

                Dim updFolderList As Dictionary(Of Int64, SegmentModel) = GetSegmentCount(resStr)

                For Each updSgt In updFolderList

                    GetSegmentFast(updSgt.Key).SegmentModel.UpdateSegment(updSgt.Value)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' noResult receives an output that is discarded; the return value and resStr carry the
    ''' outcome.
    ''' </summary>
    Private Function RequestFolderCount(ByVal usrId As Int64, ByVal sgtids As Dictionary(Of Int64, String), ByRef resStr As String) As Boolean
        Dim noResult As Integer = 0
        Return SimpleInterface.ExecuteProcess(ServerObject.Type.GetCount, CreateRequestFolderCountXML(usrId, sgtids), resStr, noResult, False, False)
    End Function

    ''' <summary>
    ''' Builds an info table with one row (user id, isNewVersion and action 2) and an sgtidlst table
    ''' with one row per dictionary key.
    ''' </summary>
    Private Shared Function CreateRequestFolderCountXML(ByVal usrId As Int64, ByVal sgtids As Dictionary(Of Int64, String)) As String
        Dim xmlMngr As New Manager()
        xmlMngr.AddTable("info")
        xmlMngr.AddNew()
        xmlMngr.ValNum("usrid") = usrId
        xmlMngr.ValBool("isNewVersion") = True
        xmlMngr.ValNum("action") = 2
        xmlMngr.AddTable("sgtidlst")
        For Each sgtId In sgtids
            xmlMngr.AddNew()
            xmlMngr.ValNum("sgtid") = sgtId.Key
        Next
        Return xmlMngr.Source
    End Function

    ''' <summary>
    ''' Parses the sgtidlst reply into models holding id, count and name. Invalid input, a missing
    ''' table or a repeated id gives an empty dictionary.
    ''' </summary>
    Public Function GetSegmentCount(ByVal resXml As String) As Dictionary(Of Int64, SegmentModel)
        Dim xmlMngr As New Manager(resXml)
        Dim retList As New Dictionary(Of Int64, SegmentModel)
        Try
            If xmlMngr.IsValid AndAlso xmlMngr.SetTable("sgtidlst") Then
                While xmlMngr.Next
                    Dim sgt As New SegmentModel(xmlMngr.ValNum("sgtid"), 0, 0, xmlMngr.ValNum("count"))
                    sgt.Name = xmlMngr.ValStr("sgtNme")
                    retList.Add(sgt.Id, sgt)
                End While
            End If
        Catch ex As Exception
            Return New Dictionary(Of Int64, SegmentModel)
        End Try
        Return retList
    End Function
#End Region

#Region "Misc"
    ''' <summary>
    ''' Stores the new default, then lets the previous default's view model refresh its display
    ''' through StandardChanged. A previous default of 0 is treated as none. The new default is
    ''' notified only through SegmentListChanged.
    ''' </summary>
    Public Sub SetDefaultSegment(ByVal sgtId As Int32)
        Dim lastDefault As Int64 = VelneZa.ServerUserOptions.UserOptions.DefaultPublicSegment
        VelneZa.ServerUserOptions.UserOptions.DefaultPublicSegment = sgtId
        If lastDefault <> 0 Then
            Dim sgt As SegmentViewModel = GetSegmentFast(lastDefault)
            If Not sgt Is Nothing Then sgt.StandardChanged()
        End If
        RaiseEvent SegmentListChanged()
    End Sub

    ''' <summary>
    ''' After storing the source, walks the whole tree so every node re-evaluates its paste state.
    ''' </summary>
    Public Sub SetCopySegment(ByVal copySegment As SegmentViewModel)
        Me.SegmentToCopy = copySegment
        SetPasteEnabled(Me.SegmentList)
    End Sub
    Public Sub SetCopyStructSegment(ByVal copyStructSegment As SegmentViewModel)
        Me.SegmentStructToCopy = copyStructSegment
        SetPasteStructEnabled(Me.SegmentList)
    End Sub

    ''' <summary>
    ''' After confirmation, copies the structure on the server and rebuilds synchronously on this
    ''' thread, so the lookups that follow see the new builder. The clipboard is cleared and paste
    ''' states refreshed. The event carries a new view model made from the server result, not the
    ''' instance in the rebuilt tree.
    ''' </summary>
    Public Sub PasteStructSegment(ByVal pasteSegment As SegmentViewModel)
        If Not Me.SegmentStructToCopy Is Nothing Then

            If SipDialog.Show(LngSelect.My.Resources.strings.doYouReallyWantToCopy & vbNewLine & Me.SegmentStructToCopy.SegmentModel.Name & " in " & pasteSegment.SegmentModel.Name, "", Forms.MessageBoxButtons.YesNo, Forms.MessageBoxIcon.Question) = Forms.DialogResult.Yes Then
                Dim newSgt As SegmentModel = SegmentFunctions.CopyServerSegment(Me.SegmentStructToCopy.Id, pasteSegment.Id, True, Me.SegmentStructToCopy.SegmentModel)
                Me.THREAD_RebuildLocalTree()
                Me.SegmentStructToCopy = Nothing
                SetPasteStructEnabled(Me.SegmentList)
                'Auto-expand folder where segment has been pasted into
                Dim copyToSegment As SegmentViewModel = GetSegmentFast(pasteSegment.Id)
                copyToSegment.SelectExpanded = True
                copyToSegment.AssignExpanded = True
                Dim nSgtVm As New SegmentViewModel()
                nSgtVm.FromSipServerSegment(newSgt)
                RaiseEvent FolderCommandCompleted(nSgtVm)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refuses a copy between member-based and family-based folders in either direction, which is
    ''' stricter than the move rules. Otherwise it follows PasteStructSegment but copies without the
    ''' structure flag.
    ''' </summary>
    Public Sub PasteSegment(ByVal targetSegment As SegmentViewModel)
        If Not Me.SegmentToCopy Is Nothing Then

            If Me.SegmentToCopy.SegmentModel.IsMemBased = False And targetSegment.SegmentModel.IsMemBased = True Then

                SipDialog.Show("Ein familienbasiertes Segment kann nicht in ein memberbasiertes Segment kopiert werden!", "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error)
                Return

            End If
            If Me.SegmentToCopy.SegmentModel.IsMemBased = True And targetSegment.SegmentModel.IsMemBased = False Then

                SipDialog.Show("Ein memberbasiertes Segment kann nicht in ein familienbasiertes Segment kopiert werden!", "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error)
                Return

            End If


            If SipDialog.Show( _
            LngSelect.My.Resources.strings.doYouReallyWantToCopy & vbNewLine & Me.SegmentToCopy.SegmentModel.Name & " in " & targetSegment.SegmentModel.Name, "", _
            Forms.MessageBoxButtons.YesNo, Forms.MessageBoxIcon.Question) = Forms.DialogResult.Yes Then

                Dim newSgt As SegmentModel = SegmentFunctions.CopyServerSegment(Me.SegmentToCopy.Id, targetSegment.Id, False, Me.SegmentToCopy.SegmentModel)
                ' Runs the rebuild body directly rather than on a thread, so GetSegmentFast below
                ' sees the new tree.
                Me.THREAD_RebuildLocalTree()
                Me.SegmentToCopy = Nothing
                SetPasteEnabled(Me.SegmentList)

                'Auto-expand folder where segment has been pasted into
                Dim copyToSegment As SegmentViewModel = GetSegmentFast(targetSegment.Id)
                copyToSegment.SelectExpanded = True
                copyToSegment.AssignExpanded = True
                Dim nSgtVm As New SegmentViewModel()
                nSgtVm.FromSipServerSegment(newSgt)
                RaiseEvent FolderCommandCompleted(nSgtVm)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Recurses into the children before notifying each node, so the whole subtree is covered at
    ''' every level.
    ''' </summary>
    Private Sub SetPasteEnabled(ByVal lst As ThreadsafeObservableCollection(Of SegmentViewModel))
        For Each sgt In lst
            SetPasteEnabled(sgt.SegmentList)
            sgt.PasteChanged()
        Next
    End Sub

    Private Sub SetPasteStructEnabled(ByVal lst As ThreadsafeObservableCollection(Of SegmentViewModel))
        For Each sgt In lst
            SetPasteStructEnabled(sgt.SegmentList)
            sgt.PasteStructChanged()
        Next
    End Sub

    ''' <summary>
    ''' Returns the model behind a view model in the tree, or Nothing for an unknown id.
    ''' </summary>
    Public Function GetSipSvrSegment(ByVal sgtId As Int64) As SegmentModel
        Dim sgt As SegmentViewModel = Me.GetSegmentFast(sgtId)
        If Not sgt Is Nothing Then
            Return sgt.SegmentModel
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Blocks the caller, polling every 500 ms, and returns once the builder's SgtList has
    ''' entries or the rebuild has finished.
    ''' </summary>
    Public Sub GetTopSgtId(ByVal usrId As Int64, ByRef outPubTopSgt As Int64, ByRef outUserDefSgt As Int64, ByRef outLclTopSgt As Int64, ByRef outMemBasedSgt As Int64)

        ' A rebuild is started only when the flat list is empty; the loop then blocks the calling
        ' thread until the list fills or the rebuild finishes.
        If m_SgtTreeBuilder.SgtList.Count = 0 Then
            Me.RebuildLocalTree()
        End If

        While m_SgtTreeBuilder.SgtList.Count = 0 AndAlso Not m_SegmentTreeReady
            Thread.Sleep(500)
        End While

        GetTopSgtId(outPubTopSgt, outUserDefSgt, outLclTopSgt)


    End Sub

    ''' <summary>
    ''' Scans the flat model list, and the last match wins for each output. Outputs with no match
    ''' keep their incoming value, which is 0 for fresh locals as in CorrectNodes.
    ''' </summary>
    Private Sub GetTopSgtId(ByRef outPubTopSgt As Int64, ByRef outUserDefSgt As Int64, ByRef outLclTopSgt As Int64)
        For Each sgt In m_SgtTreeBuilder.SgtList
            If sgt.ParId = 100000001 Then
                outPubTopSgt = sgt.Id
            End If
            If sgt.ParId = 10 Then
                outLclTopSgt = sgt.Id
            End If
            If sgt.IsTopMyFolder Then
                outUserDefSgt = sgt.Id
            End If

        Next
    End Sub

    ''' <summary>
    ''' Starts a rebuild only for an empty list, then blocks on the ready flag. A list holding only
    ''' the placeholder waits for the rebuild already running.
    ''' </summary>
    Public Function GetPubNodeList(ByVal isAssign As Boolean) As Dictionary(Of Int64, SegmentModel)
        If Me.SegmentList.Count = 0 Then
            Me.RebuildLocalTree()
        End If

        While Not m_SegmentTreeReady
            Thread.Sleep(500)
        End While

        Return CorrectNodes(isAssign)

    End Function

    ''' <summary>
    ''' Returns cloned models, so the reparenting below never touches the tree. The public top is
    ''' left out, orphans are reattached under its id, and the user-defined top is removed at the
    ''' end. In assign mode the minimum permission is 1; otherwise it is 0.
    ''' </summary>
    Public Function CorrectNodes(ByVal isAssign As Boolean) As Dictionary(Of Int64, SegmentModel)
        Dim retList As New Dictionary(Of Int64, SegmentModel)
        Dim minPms As Int64 = 0
        Dim pubTopSgt As Int64
        Dim userDefSgt As Int64
        Dim lclTopSgt As Int64
        GetTopSgtId(pubTopSgt, userDefSgt, lclTopSgt)

        If isAssign Then minPms = 1

        'retlist nur rückgeben soffern die segmente kinder haben

        Dim svrLst As List(Of SegmentViewModel) = GetListOfAllSegments()

        For Each sgt In svrLst

            ' And binds tighter than Or, so this reads (permission is enough And not the public
            ' top) Or the top My folder. The top My folder is always taken, though it is removed
            ' again before returning.
            If sgt.SegmentModel.Pms >= minPms And sgt.Id <> pubTopSgt Or sgt.SegmentModel.IsTopMyFolder Then

                ' When assigning, a folder with only read permission is kept only if some
                ' descendant has assign permission.
                If Not (sgt.SegmentModel.Pms = SegmentPermissionType.Read And isAssign) OrElse SegmentHasChild(svrLst, sgt, SegmentPermissionType.Assign) Then retList.Add(sgt.Id, sgt.CloneServerSegment)

            End If
        Next

        ' A clone whose parent is not in the result gets pubTopSgt as its parent, except the
        ' public and local tops themselves. The public top is not in the result, so these nodes
        ' point to an id outside the dictionary.
        For Each sgt In retList.Values
            If Not retList.ContainsKey(sgt.ParId) Then
                'reattach to top pub sgt

                If sgt.Id <> pubTopSgt And sgt.Id <> lclTopSgt Then
                    sgt.SetNewParId(pubTopSgt)
                End If

            End If
        Next

        'Stumpfe in NAV nicht anzeigen
        'zu Stumpfen werden nur segmente gequeried, wodurch
        'das top pubic und privat ordner immer als stumpf erscheint

        If retList.ContainsKey(userDefSgt) Then retList.Remove(userDefSgt)


        Return retList


    End Function

    ''' <summary>
    ''' Searches the flat list for direct children of sgt. A child that meets minPms returns True;
    ''' otherwise the search recurses through that child. For example, a read folder with a read
    ''' child whose own child can assign returns True.
    ''' </summary>
    Private Function SegmentHasChild(ByVal svrSegLst As List(Of SegmentViewModel), ByVal sgt As SegmentViewModel, ByVal minPms As Integer) As Boolean
        Dim containsChild As Boolean = False
        For Each s In svrSegLst
            If s.SegmentModel.ParId = sgt.Id Then
                If s.SegmentModel.Pms >= minPms Then

                    Return True
                Else
                    containsChild = SegmentHasChild(svrSegLst, s, minPms)
                    If containsChild Then Return True

                End If
            End If
        Next

        Return containsChild 'is false
    End Function

    
    ''' <summary>
    ''' Refills the shared buffer with a walk that lists children before their parent.
    ''' </summary>
    Public Function GetListOfAllSegments() As List(Of SegmentViewModel)
        m_allSegmentList.Clear()
        AddToAllSegmentList(Me.SegmentList)
        Return m_allSegmentList
    End Function
    Private Sub AddToAllSegmentList(ByVal lst As ThreadsafeObservableCollection(Of SegmentViewModel))
        For Each sgt In lst
            AddToAllSegmentList(sgt.SegmentList)
            m_allSegmentList.Add(sgt)
        Next
    End Sub

    Public Function GetCheckedSegments() As List(Of SegmentViewModel)
        Return GetListOfCheckedSegments()

    End Function

    ''' <summary>
    ''' Reads checked flags from the dictionary, not the visible tree, and returns the shared
    ''' buffer.
    ''' </summary>
    Private Function GetListOfCheckedSegments() As List(Of SegmentViewModel)
        m_checkedSegmentList.Clear()
        For Each sgt In m_SgtTreeBuilder.SgtViewList.Values
            If sgt.IsChecked Then
                m_checkedSegmentList.Add(sgt)
            End If
        Next
        Return m_checkedSegmentList
    End Function
    Public Function GetSegment(ByVal sgtId As Int64) As SegmentViewModel
        Return GetSegmentFast(sgtId)
    End Function

    ''' <summary>
    ''' Clears every check, then checks each listed id and expands all of its ancestors on both
    ''' sides. Ids not in the tree are skipped.
    ''' </summary>
    Public Sub CheckAllIds(ByVal sgtIds() As Int64)

        For Each sgt In m_SgtTreeBuilder.SgtViewList.Values
            sgt.IsChecked = False
        Next

        For Each id In sgtIds
            Dim sgt As SegmentViewModel = Nothing
            If m_SgtTreeBuilder.SgtViewList.TryGetValue(id, sgt) Then
                sgt.IsChecked = True
                Dim parId As Int64 = sgt.SegmentModel.ParId
                ' The sgt variable is reused as the TryGetValue output, so after each step it
                ' refers to the ancestor just found.
                While m_SgtTreeBuilder.SgtViewList.TryGetValue(parId, sgt)
                    sgt.AssignExpanded = True
                    sgt.SelectExpanded = True
                    parId = sgt.SegmentModel.ParId
                End While
            End If
        Next

    End Sub

    ''' <summary>
    ''' The single lookup path for id to view model; it returns Nothing rather than throwing for an
    ''' unknown id.
    ''' </summary>
    Private Function GetSegmentFast(ByVal id As Int64) As SegmentViewModel
        If m_SgtTreeBuilder.SgtViewList.ContainsKey(id) Then
            Return m_SgtTreeBuilder.SgtViewList(id)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Lets outside code raise the event after changing nodes directly.
    ''' </summary>
    Public Sub RaiseSegmentListChanged()
        RaiseEvent SegmentListChanged()
    End Sub

#End Region

End Class
