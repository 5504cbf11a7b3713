Imports System.Windows.Interop
Imports System.Windows.Forms.Integration
Imports System.Windows.Threading
''' <summary>
''' Tracks one selection window and any number of assignment windows, each assignment window stored
''' under its tree key.
''' </summary>
Public Class Itf


    Private WithEvents m_FormSelect As FormSegmentSelection

    ''' <summary>
    ''' Assignment windows by tree key. CreateAssignTree uses Add, so opening a key already in the
    ''' pool throws ArgumentException after the window is built but before it is shown.
    ''' </summary>
    Private WithEvents m_FormAssignPool As New Dictionary(Of Long, FormSegmentAssign)

    Private WithEvents m_SearchAreaSelectionForm As FormSegmentSelection

    Public Sub New(ByVal inUserInfo As IxsaLix.Types.User, ByVal inSrchArea As Object)
        'User Name setzen
        Glob.User = inUserInfo

        'Such bereich stellen
        Glob.SearchArea = inSrchArea

        'create Server connection
        'this is used from the form - it's necessary to bypass an error
        Glob.NewServer = New VelneZa.SegmentFunctions()
    End Sub

    ''' <summary>
    ''' creates the selection tree
    ''' </summary>
    ''' <param name="inKey"></param>
    ''' <remarks></remarks>
    Public Function CreateSelectionTree(ByVal inKey As Long) As FormSegmentSelection

        ' Only one selection window is kept; if one already exists, the inKey of a later call is
        ' not applied to it.
        If m_FormSelect Is Nothing Then
                m_FormSelect = New FormSegmentSelection(New FormSegmentSelectionViewModel(inKey, False))
            End If

            'specify not parent for the helper
            Dim objHelp As New WindowInteropHelper(m_FormSelect)

            ' A WPF window reports IntPtr.Zero until its native window has been created, so a
            ' window that has never been shown is replaced by a fresh one here.
            If objHelp.Handle = IntPtr.Zero Then
                m_FormSelect = New FormSegmentSelection(New FormSegmentSelectionViewModel(inKey, False))
            End If


            'setup segment tree list if necessary
            If GlobSegmentTree.SegmentList.Count = 0 Then
                ' Fills the shared segment list before the window needs it; an already filled list
                ' is reused as is.
                GlobSegmentTree.RebuildLocalTree()
            End If

            ' Lets a WPF window opened modeless from a Windows Forms host receive keyboard input
            ' such as Tab and accelerator keys.
            ElementHost.EnableModelessKeyboardInterop(m_FormSelect)

            'here only if handle is already set        
            If m_FormSelect.Visibility = Windows.Visibility.Visible Then
                ' A visible window is only brought to the front, so repeated calls never open a
                ' second selection window.
                m_FormSelect.Activate()
            Else
                'wenn maximiert überschreibt MnuPositionSelection.Checked die Voreinstellung maximiert
                m_FormSelect.Show()
            End If

            Return m_FormSelect

    End Function

    ''' <summary>
    ''' creates an assign tree
    ''' </summary>
    ''' <param name="inKey"></param>
    ''' <remarks></remarks>
    Public Function CreateAssignTree(ByVal inKey As Long) As FormSegmentAssign

        ' The rebuild and interop setup below run before Show, in the same order as for the
        ' selection window.
        Dim myAssWindow As New FormSegmentAssign(New FormSegmentAssignViewModel(inKey))

        'setup segment tree list if necessary
        If GlobSegmentTree.SegmentList.Count = 0 Then
            GlobSegmentTree.RebuildLocalTree()
        End If

        ElementHost.EnableModelessKeyboardInterop(myAssWindow)

        'add to pool
        m_FormAssignPool.Add(inKey, myAssWindow)
        AddHandler myAssWindow.Closed, Sub(sender As Object, e As EventArgs)
                                           If m_FormAssignPool.ContainsKey(inKey) AndAlso m_FormAssignPool(inKey) Is myAssWindow Then m_FormAssignPool.Remove(inKey)
                                       End Sub

        myAssWindow.Show()

        Return myAssWindow
    End Function

    ''' <summary>
    ''' Updates the segment tree
    ''' </summary>
    ''' <remarks>
    ''' Should be called every time a segment is created, changed or deleted in segment assignment form
    ''' Needs to be called every time a segment is created, changed or deleted in the main program
    ''' </remarks>
    Public Sub Refresh()
        GlobSegmentTree.RebuildLocalTree()
    End Sub

    ''' <summary>
    ''' defines which segments are selected
    ''' </summary>
    ''' <param name="sgtLst"></param>
    ''' <remarks></remarks>
    Public Sub SetSegmentSelection(ByVal sgtLst() As Long)
        GlobSegmentTree.SetSelList(sgtLst)

        GlobSegmentTree.SetSegmentSelection()
    End Sub
    ''' <summary>
    ''' returns the number of opened forms
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetVisibleFormCount() As Long
        Dim cntFrms As Long = 0
        ' Only visible windows count; a hidden selection window or hidden pool entries are
        ' skipped.
        If Not m_FormSelect Is Nothing AndAlso m_FormSelect.Visibility = Windows.Visibility.Visible Then cntFrms += 1
        For Each frm As FormSegmentAssign In m_FormAssignPool.Values
            If frm.Visibility = Windows.Visibility.Visible Then cntFrms += 1
        Next
        Return cntFrms
    End Function

    ''' <summary>
    ''' Closes all opened forms
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CloseAllWindows()

        'close selection window
        If Not m_FormSelect Is Nothing AndAlso
            m_FormSelect.Visibility = Windows.Visibility.Visible Then
            'kein close wegen user hier
            m_FormSelect.Dispatcher.Invoke(New m_CloseSelectionFormHandler(AddressOf DISPATCHER_CloseSelectionForm), New Object() {m_FormSelect})
        End If

        'close assign windows
        For Each frm As FormSegmentAssign In New List(Of FormSegmentAssign)(m_FormAssignPool.Values)

            'cross thread operations prevention!!!
            frm.Dispatcher.Invoke(New m_CloseAssignFormHandler(AddressOf DISPATCHER_CloseAssignForm), New Object() {frm})
        Next
    End Sub

    ''' <summary>
    ''' clean up for Selection subwindows
    ''' </summary>
    ''' <param name="frm">The Selection form</param>
    ''' <remarks></remarks>
    Private Sub DISPATCHER_CloseSelectionForm(ByVal frm As FormSegmentSelection)
        ' Closing raises Closed, which clears m_FormSelect in FormSelect_Close.
        frm.Close()
    End Sub

    ''' <summary>
    ''' clean up for Assignment subwindows
    ''' </summary>
    ''' <param name="frm">The Assignment form</param>
    ''' <remarks></remarks>
    Private Sub DISPATCHER_CloseAssignForm(ByVal frm As FormSegmentAssign)
        frm.Close()
    End Sub


    ''' <summary>
    ''' Checks if a requested tree is open
    ''' </summary>
    ''' <param name="inKey">The requested tree</param>
    ''' <returns>true if the tree is already open</returns>
    ''' <remarks></remarks>
    Public Function ContainsTree(ByVal inKey As Long) As Boolean
        Dim doesContain As Boolean = False

        ' A key matches either an assignment window or the key of the selection window's view
        ' model.
        If m_FormAssignPool.ContainsKey(inKey) Then
            doesContain = True
        End If

        If Not m_FormSelect Is Nothing Then
            ' TryCast yields Nothing for any other DataContext, which then counts as no match
            ' instead of raising an error.
            Dim frmSel As FormSegmentSelectionViewModel = TryCast(m_FormSelect.DataContext, FormSegmentSelectionViewModel)
            If frmSel IsNot Nothing AndAlso frmSel.Key = inKey Then doesContain = True
        End If

        Return doesContain
    End Function

    ''' <summary>
    ''' returns a segment reference
    ''' </summary>
    ''' <param name="sgtId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSegment(ByVal sgtId As Long) As VelneZa.SegmentModel
        'setup segment tree list if necessary
        If GlobSegmentTree.SegmentList.Count = 0 Then
            GlobSegmentTree.RebuildLocalTree()
        End If

        'wait while segmnt tree is not ready
        While Not GlobSegmentTree.SegmentTreeReady
            System.Threading.Thread.Sleep(200)
            System.Windows.Forms.Application.DoEvents()
        End While

        Return GlobSegmentTree.GetSipSvrSegment(sgtId)
    End Function

    ''' <summary>
    ''' returns a segment reference
    ''' </summary>
    ''' <param name="sgtId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetWPFSegment(ByVal sgtId As Long) As SegmentViewModel
        'setup segment tree list if necessary
        If GlobSegmentTree.SegmentList.Count = 0 Then
            GlobSegmentTree.RebuildLocalTree()
        End If

        'wait while segmnt tree is not ready
        While Not GlobSegmentTree.SegmentTreeReady
            System.Threading.Thread.Sleep(200)
            System.Windows.Forms.Application.DoEvents()
        End While

        Return GlobSegmentTree.GetSegment(sgtId)
    End Function


    ''' <summary>
    ''' returns a segment reference
    ''' </summary>
    ''' <param name="sgtId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSegmentTitle(ByVal sgtId As Long) As String
        Dim inPutSgt As VelneZa.SegmentModel

        'setup segment tree list if necessary
        If GlobSegmentTree.SegmentList.Count = 0 Then
            GlobSegmentTree.RebuildLocalTree()
        End If

        'wait while segmnt tree is not ready
        While Not GlobSegmentTree.SegmentTreeReady
            System.Threading.Thread.Sleep(200)
            System.Windows.Forms.Application.DoEvents()
        End While

        'get segment name
        inPutSgt = GlobSegmentTree.GetSipSvrSegment(sgtId)
        ' An unknown segment id returns an empty string rather than Nothing.
        If Not inPutSgt Is Nothing Then Return inPutSgt.Name

        Return ""
    End Function

    ''' <summary>
    ''' returns top segment information
    ''' </summary>
    ''' <param name="outPubTopSgt"></param>
    ''' <param name="outUserDefSgt"></param>
    ''' <param name="outLclTopSgt"></param>
    ''' <param name="outMemBasedSgt"></param>
    ''' <remarks></remarks>
    Public Sub GetTopSgtId(ByRef outPubTopSgt As Long, ByRef outUserDefSgt As Long, ByRef outLclTopSgt As Long, ByRef outMemBasedSgt As Long)
        'setup segment tree list if necessary
        If GlobSegmentTree.SegmentList.Count = 0 Then
            GlobSegmentTree.RebuildLocalTree()
        End If

        'wait while segmnt tree is not ready
        While Not GlobSegmentTree.SegmentTreeReady
            System.Threading.Thread.Sleep(200)
            System.Windows.Forms.Application.DoEvents()
        End While

        ' Top ids are resolved for the user set in the constructor.
        GlobSegmentTree.GetTopSgtId(Glob.User.Id, outPubTopSgt, outUserDefSgt, outLclTopSgt, outMemBasedSgt)
    End Sub

    ''' <summary>
    ''' Returns a List of all top segments
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTopPubSgtList() As Dictionary(Of Long, VelneZa.SegmentModel)
        'setup segment tree list if necessary
        If GlobSegmentTree.SegmentList.Count = 0 Then
            GlobSegmentTree.RebuildLocalTree()
        End If

        'wait while segmnt tree is not ready
        While Not GlobSegmentTree.SegmentTreeReady
            System.Threading.Thread.Sleep(200)
            System.Windows.Forms.Application.DoEvents()
        End While

        Return GlobSegmentTree.GetPubNodeList(False)
    End Function

    ''' <summary>
    ''' Returns an array of the open assignment trees keys
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAssignTreeKeys() As Long()
        Dim intArray As New List(Of Long)

        For Each key As Long In m_FormAssignPool.Keys
            intArray.Add(key)
        Next

        Return intArray.ToArray
    End Function

    ''' <summary>
    ''' Requests an open assignment tree
    ''' </summary>
    ''' <param name="key">Key of the requested tree</param>
    ''' <returns>The requested tree</returns>
    ''' <remarks></remarks>
    Public Function GetAssignTree(ByVal key As Long) As FormSegmentAssign
        ' An unknown key returns Nothing instead of throwing.
        If m_FormAssignPool.ContainsKey(key) Then
            Return m_FormAssignPool(key)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Assigns list given list of Members incl. all their member dependencies to a segment
    ''' </summary>
    ''' <param name="sgtId">segment Id</param>
    ''' <param name="memIds">list of member Ids</param>
    ''' <remarks></remarks>
    Public Sub AssignMemIds(ByVal sgtId As Long, ByVal memIds() As Long)
        GlobSegmentTree.AssignMemIds(GlobSegmentTree.GetSegment(sgtId), Array.ConvertAll(memIds, Function(m) CInt(m)), True)
    End Sub

    ''' <summary>
    ''' Exposes the number of trees the user has opened
    ''' </summary>
    ''' <returns>Number of open trees</returns>
    ''' <remarks></remarks>
    Public Function GetTreeCount() As Long
        Dim treeCount As Long = 0

        ' Counts pool entries whether or not their windows are visible, unlike
        ' GetVisibleFormCount. The selection window counts for as long as the reference is held,
        ' and the reference is cleared when the window closes.
        treeCount += m_FormAssignPool.Count

        If Not m_FormSelect Is Nothing Then
            treeCount += 1
        End If

        Return treeCount
    End Function

    ''' <summary>
    ''' Locks or unlock the right click menu
    ''' </summary>
    Public Sub LockSegmentClick(ByVal isLock As Boolean)
        If Not m_FormSelect Is Nothing Then
            ' Nothing is sent when no selection window exists. Invoke waits until the lock state
            ' has been applied on the window's thread.
            m_FormSelect.Dispatcher.Invoke(New m_LockSegmentClickHandler(AddressOf DISPATCHER_LockSegmentClick), New Object() {m_FormSelect, isLock})
        End If
    End Sub

    ''' <summary>
    ''' Dispatches the LockSegmentClick call so it is run in the Selection window's context
    ''' </summary>
    Private Sub DISPATCHER_LockSegmentClick(ByVal frm As FormSegmentSelection, ByVal isLock As Boolean)
        Try
            ' Errors are reported here and do not reach the caller of LockSegmentClick.
            Dim frmDtCtxt As FormSegmentSelectionViewModel = TryCast(frm.DataContext, FormSegmentSelectionViewModel)
            If Not frmDtCtxt Is Nothing Then
                frmDtCtxt.LockSegmentClick(isLock)
            End If
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Deletes the respond variable
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SearchAreaSelForm_Close() Handles m_SearchAreaSelectionForm.Closed
        ' Clearing the reference drops the closed window, so it is not reused.
        m_SearchAreaSelectionForm = Nothing
    End Sub

    ''' <summary>
    ''' Deletes the respond variable
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FormSelect_Close() Handles m_FormSelect.Closed
        ' After this, CreateSelectionTree builds a new window and the counters and getters treat
        ' the selection tree as absent.
        m_FormSelect = Nothing
    End Sub

    ''' <summary>
    ''' Remove search from all segments
    ''' </summary>
    ''' <param name="searchId">Id of the search to be removed</param>
    ''' <remarks></remarks>
    Public Sub RemoveSearchFromAllSegments(ByVal searchId As Long)
        'changes where made
        Dim changesWhereMade As Boolean = False

        Dim segList As List(Of SegmentViewModel) = GlobSegmentTree.GetListOfAllSegments()

        For Each oSegWorkNode As SegmentViewModel In segList
            If oSegWorkNode.SearchId = searchId Then
                'get parameters
                Dim id As Long = oSegWorkNode.Id
                ' SetSegmentDetails takes every detail in one call, so the current name,
                ' observation flag, comment, description and filter are read first and passed back
                ' in.
                Dim name As String = oSegWorkNode.SegmentModel.Name
                Dim obs As Boolean = oSegWorkNode.SegmentModel.IsObservated
                Dim cmt As String = oSegWorkNode.SegmentModel.Comment
                Dim desc As String = oSegWorkNode.SegmentModel.Description
                Dim fil As Long = oSegWorkNode.FilterId

                'set parameters
                GlobSegmentTree.SetSegmentDetails(id, False, False, False, False, True, False, name, obs, cmt, desc, fil, 0, False, 0, "")

                ' The flag makes the tree rebuild run once after the loop, and only when at least
                ' one segment matched.
                changesWhereMade = True
            End If
        Next

        'refresh local tree
        If changesWhereMade Then Refresh()
    End Sub

    ''' <summary>
    ''' Selects a standard segment
    ''' </summary>
    ''' <param name="sgtId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SelectStandardSegment(ByVal sgtId As Long) As Boolean
        Dim isSelected As Boolean = False

        If Not m_FormSelect Is Nothing Then
            Dim frmDtCtxt As FormSegmentSelectionViewModel = TryCast(m_FormSelect.DataContext, FormSegmentSelectionViewModel)
            If Not frmDtCtxt Is Nothing Then
                ' True only means a selection view model was present; it does not confirm that
                ' sgtId was found.
                isSelected = True
                frmDtCtxt.SelectStandardSegment(sgtId)
            End If
        End If

        Return isSelected

    End Function

    ''' <summary>
    ''' Returns Id of the selected segment or -1 if nothing is selected
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property GetSelectedSegmentId() As Long
        Get
            'result
            Dim sgtId As Long = 0

            If m_FormSelect Is Nothing Then
                ' -1 covers three cases: no selection window, no selection view model, or no
                ' selected segment.
                sgtId = -1
            Else
                Dim frmDtCtxt As FormSegmentSelectionViewModel = TryCast(m_FormSelect.DataContext, FormSegmentSelectionViewModel)
                If Not frmDtCtxt Is Nothing Then
                    If Not frmDtCtxt.SelectedSegment Is Nothing Then
                        sgtId = frmDtCtxt.SelectedSegment.Id
                    Else
                        sgtId = -1
                    End If
                Else
                    sgtId = -1
                End If
            End If

            Return sgtId
        End Get
    End Property

    ''' <summary>
    ''' Get Tree Selection Form
    ''' </summary>
    Public ReadOnly Property GetSelectionForm() As FormSegmentSelection
        Get
            If Not m_FormSelect Is Nothing Then Return m_FormSelect
            Return Nothing
        End Get
    End Property

#Region "Dispatcher delegates"
    ''' <summary>
    ''' Dispatch delegate, to handle multithreaded calls to 'CloseAssignForm'. 
    ''' Is used from the segment tree form WPF
    ''' </summary>
    ''' <remarks></remarks>
    Private Delegate Sub m_CloseAssignFormHandler(ByVal frm As FormSegmentAssign)

    ''' <summary>
    ''' Dispatch delegate, to handle multithreaded calls to 'CloseSelectionForm'. 
    ''' Is used from the segment tree form WPF
    ''' </summary>
    ''' <remarks></remarks>
    Private Delegate Sub m_CloseSelectionFormHandler(ByVal frm As FormSegmentSelection)

    ''' <summary>
    ''' Dispatch delegate, to handle multithreaded calls to 'LockSegmentClick'. 
    ''' Is used from the segment tree form WPF
    ''' </summary>
    ''' <remarks></remarks>
    Private Delegate Sub m_LockSegmentClickHandler(ByVal frm As FormSegmentSelection, ByVal isLock As Boolean)
#End Region

End Class
