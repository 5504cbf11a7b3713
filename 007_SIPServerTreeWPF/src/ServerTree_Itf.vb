' Keeps one shared access point for the segment tree windows: a single selection window, a pool of
' assign windows held by caller-supplied key, and a lazily built search-area selection window.
' Opening methods wrap a window around its view model, rebuild the shared GlobSegmentTree when its
' SegmentList is empty, enable keyboard interop for the modeless WPF window and show it. Query
' methods read the same tree, first waiting until SegmentTreeReady is true. Closed handlers clear
' stored references and remove pool entries, so later counts, lookups and opens see only windows
' still open.
Imports VelneZa
Imports System.Windows.Interop
Imports System.Windows.Forms.Integration

Public Class ServerTree_Itf

    ''' <summary>
    ''' These delegates let close and lock calls be marshalled onto each window's own Dispatcher
    ''' thread.
    ''' </summary>
    Private Delegate Sub CloseSelectionFormHandler(ByVal frm As FormSegmentSelection)
    Private Delegate Sub CloseAssignFormHandler(ByVal frm As FormSegmentAssign)
    Private Delegate Sub LockSegmentClickHandler(ByVal frm As FormSegmentSelection, ByVal isLock As Boolean)

    Private WithEvents _formSelect As FormSegmentSelection
    ''' <summary>
    ''' Assign windows keyed by the inKey passed to CreateAssignTree; an entry is removed when its
    ''' window raises Closed.
    ''' </summary>
    Private WithEvents _formAssignPool As New Dictionary(Of Long, FormSegmentAssign)
    Private WithEvents _searchAreaSelectionForm As FormSegmentSelection

#Region "SINGELTON"
    ''' <summary>
    ''' Built on first read of Instance; the constructor is private, so Instance is the only way to
    ''' obtain the object.
    ''' </summary>
    Private Shared _instance As ServerTree_Itf
    Public Shared ReadOnly Property Instance() As ServerTree_Itf
        Get
            If _instance Is Nothing Then
                _instance = New ServerTree_Itf()
            End If
            Return _instance
        End Get
    End Property
    Private Sub New()
    End Sub
#End Region

#Region "OPEN FORM"
    Public Function CreateSelectionTree(ByVal inKey As Integer) As FormSegmentSelection

        If _formSelect Is Nothing Then
            _formSelect = New FormSegmentSelection(New FormSegmentSelectionViewModel(inKey, False))
        End If
        ' Check if the form was opened before.
        Dim wih As New WindowInteropHelper(_formSelect)
        ' A window with no native handle has never been shown, so a fresh one is built with the
        ' current inKey; a window already shown keeps the key it was first built with, and inKey
        ' is then ignored.
        If wih.Handle = IntPtr.Zero Then
            _formSelect = New FormSegmentSelection(New FormSegmentSelectionViewModel(inKey, False))
        End If
        If GlobSegmentTree.SegmentList.Count = 0 Then
            GlobSegmentTree.RebuildLocalTree()
        End If
        ElementHost.EnableModelessKeyboardInterop(_formSelect)
        ' A visible window is only brought to the front; a hidden or newly built one is shown.
        If _formSelect.Visibility = Windows.Visibility.Visible Then
            _formSelect.Activate()
        Else
            _formSelect.Show()
        End If

        Return _formSelect
    End Function

    ''' <summary>
    ''' Every call builds a new window; because the pool uses Dictionary.Add, a key that is already
    ''' open throws ArgumentException before Show is reached.
    ''' </summary>
    Public Function CreateAssignTree(ByVal inKey As Integer) As FormSegmentAssign

        Dim _dialog As New FormSegmentAssign(New FormSegmentAssignViewModel(inKey))
        If GlobSegmentTree.SegmentList.Count = 0 Then
            GlobSegmentTree.RebuildLocalTree()
        End If
        ElementHost.EnableModelessKeyboardInterop(_dialog)
        _formAssignPool.Add(inKey, _dialog)
        ' The lambda captures inKey, so closing the window removes exactly its own pool entry,
        ' keeping ContainsTree, GetAssignTree and GetAssignTreeKeys in step with open windows.
        AddHandler _dialog.Closed, Sub(sender As Object, e As EventArgs) _formAssignPool.Remove(inKey)
        _dialog.Show()
        Return _dialog

    End Function
#End Region

#Region "GENERAL FUNCTIONS"
    Public Sub Refresh()

        GlobSegmentTree.RebuildLocalTree()

    End Sub

    ''' <summary>
    ''' The id list is handed over through SetSelList before SetSegmentSelection, which takes no
    ''' arguments, is run.
    ''' </summary>
    Public Sub SetSegmentSelection(ByVal sgtLst() As Long)
        GlobSegmentTree.SetSelList(sgtLst)
        GlobSegmentTree.SetSegmentSelection()
    End Sub

    ''' <summary>
    ''' Counts only windows whose Visibility is Visible: a hidden selection window plus two visible
    ''' assign windows gives 2, where GetTreeCount gives 3.
    ''' </summary>
    Public Function GetVisibleFormCount() As Long

        Dim cnt As Long = 0
        If Not _formSelect Is Nothing Then
            If _formSelect.Visibility = Windows.Visibility.Visible Then
                cnt += 1
            End If
        End If

        For Each v As FormSegmentAssign In _formAssignPool.Values
            If v.Visibility = Windows.Visibility.Visible Then
                cnt += 1
            End If
        Next

        Return cnt

    End Function

    ''' <summary>
    ''' Close runs through each window's Dispatcher.Invoke so it executes on the thread that owns
    ''' the window; the selection window is closed only when visible.
    ''' </summary>
    Public Sub CloseAllWindows()

        If Not _formSelect Is Nothing Then
            If _formSelect.Visibility = Windows.Visibility.Visible Then
                If Not _formSelect Is Nothing Then
                    _formSelect.Dispatcher.Invoke(New CloseSelectionFormHandler(AddressOf DISPATCHER_CloseSelectionForm), New Object() {_formSelect})
                End If
            End If
        End If
        ' The pool values are copied first because each Close fires the Closed lambda that removes
        ' its entry, which would otherwise change the dictionary while it is being enumerated.
        For Each v As FormSegmentAssign In New List(Of FormSegmentAssign)(_formAssignPool.Values)
            v.Dispatcher.Invoke(New CloseAssignFormHandler(AddressOf DISPATCHER_CloseAssignForm), New Object() {v})
        Next
    End Sub
    Private Sub DISPATCHER_CloseSelectionForm(ByVal frm As FormSegmentSelection)
        frm.Close()
    End Sub
    Private Sub DISPATCHER_CloseAssignForm(ByVal frm As FormSegmentAssign)
        frm.Close()
    End Sub

    ''' <summary>
    ''' True when inKey names an open assign window or equals the Key of the selection window's view
    ''' model.
    ''' </summary>
    Public Function ContainsTree(ByVal inKey As Long) As Boolean

        Dim _retValue As Boolean = False

        If _formAssignPool.ContainsKey(inKey) Then
            _retValue = True
        End If

        If Not _formSelect Is Nothing Then
            Dim vm As FormSegmentSelectionViewModel = TryCast(_formSelect.DataContext, FormSegmentSelectionViewModel)
            If Not vm Is Nothing Then
                If vm.Key = inKey Then
                    _retValue = True
                End If
            End If
        End If

        Return _retValue

    End Function

    Public Function GetSegment(ByVal sgtId As Long) As SegmentModel

        If GlobSegmentTree.SegmentList.Count = 0 Then
            GlobSegmentTree.RebuildLocalTree()
        End If
        ' Sleeps 200 ms and pumps Windows Forms messages with DoEvents until the tree reports
        ' ready, so the calling UI thread keeps processing events meanwhile; the call does not
        ' return until SegmentTreeReady becomes true.
        While Not GlobSegmentTree.SegmentTreeReady
            Threading.Thread.Sleep(200)
            Windows.Forms.Application.DoEvents()
        End While

        Return GlobSegmentTree.GetSipSvrSegment(sgtId)

    End Function

    Public Function GetWpfSegment(ByVal sgtId As Long) As SegmentViewModel

        If GlobSegmentTree.SegmentList.Count = 0 Then
            GlobSegmentTree.RebuildLocalTree()
        End If
        While Not GlobSegmentTree.SegmentTreeReady
            Threading.Thread.Sleep(200)
            Windows.Forms.Application.DoEvents()
        End While

        Return GlobSegmentTree.GetSegment(sgtId)

    End Function

    ''' <summary>
    ''' Gives an empty string when no segment has that id.
    ''' </summary>
    Public Function GetSegmentTitle(ByVal sgtId As Long) As String

        If GlobSegmentTree.SegmentList.Count = 0 Then
            GlobSegmentTree.RebuildLocalTree()
        End If
        While Not GlobSegmentTree.SegmentTreeReady
            Threading.Thread.Sleep(200)
            Windows.Forms.Application.DoEvents()
        End While

        Dim _sgt As SegmentModel = GlobSegmentTree.GetSipSvrSegment(sgtId)
        If Not _sgt Is Nothing Then
            Return _sgt.Name
        End If

        Return ""

    End Function

    ''' <summary>
    ''' Results come back only through the four ByRef arguments, computed for the Id of the
    ''' currently logged-in user.
    ''' </summary>
    Public Sub GetTopSgtId(ByRef outPubTopSgt As Long, ByRef outUserDefSgt As Long, ByRef outLclTopSgt As Long, ByRef outMemBasedSgt As Long)

        If GlobSegmentTree.SegmentList.Count = 0 Then
            GlobSegmentTree.RebuildLocalTree()
        End If
        While Not GlobSegmentTree.SegmentTreeReady
            Threading.Thread.Sleep(200)
            Windows.Forms.Application.DoEvents()
        End While
        GlobSegmentTree.GetTopSgtId(User.Login.ActiveUser.Id, outPubTopSgt, outUserDefSgt, outLclTopSgt, outMemBasedSgt)

    End Sub

    Public Function GetTopPubSgtList() As Dictionary(Of Long, SegmentModel)

        If GlobSegmentTree.SegmentList.Count = 0 Then
            GlobSegmentTree.RebuildLocalTree()
        End If
        While Not GlobSegmentTree.SegmentTreeReady
            Threading.Thread.Sleep(200)
            Windows.Forms.Application.DoEvents()
        End While
        Return GlobSegmentTree.GetPubNodeList(False)

    End Function

    ''' <summary>
    ''' Returns a copy of the keys, so callers can loop over it while windows close and leave the
    ''' pool.
    ''' </summary>
    Public Function GetAssignTreeKeys() As Long()

        Dim _ret As New List(Of Long)
        For Each l As Long In _formAssignPool.Keys
            _ret.Add(l)
        Next
        Return _ret.ToArray

    End Function
    ''' <summary>
    ''' Nothing when no assign window is open under that key.
    ''' </summary>
    Public Function GetAssignTree(ByVal key As Long) As FormSegmentAssign

        If _formAssignPool.ContainsKey(key) Then
            Return _formAssignPool.Item(key)
        End If
        Return Nothing

    End Function

    Public Sub AssignMemIds(ByVal sgtId As Long, ByVal memIds() As Integer)
        ' Unlike the getters above, this neither rebuilds the tree nor waits for SegmentTreeReady
        ' before looking up the segment.
        GlobSegmentTree.AssignMemIds(GlobSegmentTree.GetSegment(sgtId), memIds, True)
    End Sub
    ''' <summary>
    ''' Counts stored windows whatever their visibility; the search-area window is not included.
    ''' </summary>
    Public Function GetTreeCount() As Long

        Dim _ret As Long = 0
        _ret += _formAssignPool.Count
        If Not _formSelect Is Nothing Then
            _ret += 1
        End If

        Return _ret
    End Function

    ''' <summary>
    ''' Does nothing when no selection window exists; otherwise the lock runs on the window's
    ''' Dispatcher thread, where exceptions are reported rather than thrown back to the caller.
    ''' </summary>
    Public Sub LockSegmentClick(ByVal isLock As Boolean)
        If Not _formSelect Is Nothing Then
            _formSelect.Dispatcher.Invoke(New LockSegmentClickHandler(AddressOf DISPATCHER_LockSegmentClick), New Object() {_formSelect, isLock})
        End If
    End Sub
    Private Sub DISPATCHER_LockSegmentClick(ByVal frm As FormSegmentSelection, ByVal isLock As Boolean)
        Try
            Dim vm As FormSegmentSelectionViewModel = TryCast(frm.DataContext, FormSegmentSelectionViewModel)
            If Not vm Is Nothing Then
                vm.LockSegmentClick(isLock)
            End If
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub
#End Region

#Region "SEARCH AREA SELECTION"
    ''' <summary>
    ''' Built once with the fixed key 10000001 and True as the second view model argument, where the
    ''' other selection window passes False.
    ''' </summary>
    Public ReadOnly Property SelectionForm() As FormSegmentSelection
        Get
            If _searchAreaSelectionForm Is Nothing Then
                _searchAreaSelectionForm = New FormSegmentSelection(New FormSegmentSelectionViewModel(10000001, True))
                If GlobSegmentTree.SegmentList.Count = 0 Then
                    GlobSegmentTree.RebuildLocalTree()
                End If
                Dim vm As FormSegmentSelectionViewModel = TryCast(_searchAreaSelectionForm.DataContext, FormSegmentSelectionViewModel)
                If Not vm Is Nothing Then
                    ' Lets the view model close its own window; that Closed event clears the field
                    ' so the next read builds a new window.
                    vm.CloseAction = AddressOf _searchAreaSelectionForm.Close
                End If
            End If
            Return _searchAreaSelectionForm
        End Get
    End Property
#End Region

#Region "FORM EVENTS"

    ''' <summary>
    ''' Clearing the field is needed because a closed WPF window cannot be shown again; the next
    ''' SelectionForm read builds a fresh one.
    ''' </summary>
    Private Sub SearchAreaSelForm_Close() Handles _searchAreaSelectionForm.Closed
        _searchAreaSelectionForm = Nothing
    End Sub
    Private Sub FormSelect_Close() Handles _formSelect.Closed
        _formSelect = Nothing
    End Sub
#End Region

#Region "DELETE SEARCH AREA"
    ''' <summary>
    ''' For each segment whose SearchId matches, its details are written back with name, observed
    ''' flag, comment, description and filter id kept and the remaining values set to False, zero or
    ''' an empty string.
    ''' </summary>
    Public Sub RemoveSearchFromAllSegments(ByVal searchId As Long)

        Dim _isSearchDeleted As Boolean = False
        Dim _sgtAll As List(Of SegmentViewModel) = GlobSegmentTree.GetListOfAllSegments()
        For Each s As SegmentViewModel In _sgtAll
            If s.SearchId = searchId Then
                Dim _segId As Long = s.Id
                Dim _sgtName As String = s.SegmentModel.Name
                Dim _isObservated As Boolean = s.SegmentModel.IsObservated
                Dim _segComment As String = s.SegmentModel.Comment
                Dim _segDescr As String = s.SegmentModel.Description
                Dim _filId As Long = s.FilterId
                GlobSegmentTree.SetSegmentDetails(_segId, False, False, False, False, True, False, _sgtName, _isObservated, _segComment, _segDescr, _filId, 0, False, 0, "")
                _isSearchDeleted = True
            End If
        Next
        ' The tree is rebuilt once after all matches, and not at all when no segment used the
        ' search.
        If _isSearchDeleted Then
            Refresh()
        End If

    End Sub
#End Region

#Region "SELECT STANDARD SEGMENT"
    ''' <summary>
    ''' Returns False and does nothing when there is no selection window or its DataContext is not
    ''' the expected view model.
    ''' </summary>
    Public Function SelectStandardSegment(ByVal sgtId As Long) As Boolean

        Dim _ret As Boolean = False

        If Not _formSelect Is Nothing Then
            Dim vm As FormSegmentSelectionViewModel = TryCast(_formSelect.DataContext, FormSegmentSelectionViewModel)
            If Not vm Is Nothing Then
                _ret = True
                vm.SelectStandardSegment(sgtId)
            End If
        End If

        Return _ret

    End Function
#End Region

#Region "GET SELECTED SEGMENT_ID"
    ''' <summary>
    ''' -1 stands for no window, an unexpected DataContext, or nothing selected.
    ''' </summary>
    Public ReadOnly Property GetSelectedSegmentId As Long
        Get
            If _formSelect Is Nothing Then
                Return -1
            Else
                Dim vm As FormSegmentSelectionViewModel = TryCast(_formSelect.DataContext, FormSegmentSelectionViewModel)
                If Not vm Is Nothing Then
                    If Not vm.SelectedSegment Is Nothing Then
                        Return vm.SelectedSegment.Id
                    Else
                        Return -1
                    End If
                Else
                    Return -1
                End If
            End If
        End Get
    End Property
#End Region

#Region "GET SEGMENT FORM"
    ''' <summary>
    ''' Returns the current selection window or Nothing; unlike CreateSelectionTree it never builds
    ''' one.
    ''' </summary>
    Public ReadOnly Property GetSelectionForm() As FormSegmentSelection
        Get
            If Not Me._formSelect Is Nothing Then
                Return Me._formSelect
            End If
            Return Nothing
        End Get
    End Property
#End Region

End Class
