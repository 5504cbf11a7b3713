Imports System.Windows
Imports System.Windows.Input
Imports VelneZa
Imports WPFCommon

''' <summary>
''' View model of the folder selection window. Like FormSegmentAssignViewModel it shows the shared
''' tree of GlobSegmentTree; a click on a folder raises SegmentSelect, and the folder commands sit on
''' each SegmentViewModel. Opened for the search area (isSearchArea), the folders carry check boxes
''' and the window ends with OK or Cancel; the caller reads IsOk and GetCheckedSegments.
''' </summary>
Public Class FormSegmentSelectionViewModel
    Inherits BaseViewModel

    Private m_Key As Integer = 0
    Private m_IsSearchArea As Boolean = False
    Private m_ShowOnStart As Boolean = False
    Private m_SelectedSegment As SegmentViewModel = Nothing
    Private m_IsLocked As Boolean = False
    Private m_IsOk As Boolean = False
    Private m_CloseAction As Action

    ''' <summary>
    ''' inKey identifies the window in the user option list "ShowTreeViewLst", stored with 0 (the
    ''' assign windows are stored with 1).
    ''' </summary>
    Public Sub New(inKey As Integer, isSearchArea As Boolean)
        m_Key = inKey
        m_IsSearchArea = isSearchArea
        m_ShowOnStart = New ServerOptionList(ServerUserOptions.UserOptions, "ShowTreeViewLst").ContainsOption(inKey)
        AddHandler GlobSegmentTree.SegmentListChanged, AddressOf SegmentTree_ListChanged
    End Sub

    Public Event SegmentSelect(sender As FormSegmentSelectionViewModel, sgt As SegmentModel)

    Public ReadOnly Property Title As String
        Get
            Return Glob4(45)
        End Get
    End Property

    Public ReadOnly Property Icon As String
        Get
            Return "/SIPServerTreeWPF;component/Images/SimpleFolder.png"
        End Get
    End Property

    Public ReadOnly Property Key As Integer
        Get
            Return m_Key
        End Get
    End Property

    ''' <summary>
    ''' Check boxes and the OK/Cancel buttons are shown only for the search area.
    ''' </summary>
    Public ReadOnly Property CheckVisibility As Visibility
        Get
            Return If(m_IsSearchArea, Visibility.Visible, Visibility.Collapsed)
        End Get
    End Property

    Public ReadOnly Property SegmentList As ThreadsafeObservableCollection(Of SegmentViewModel)
        Get
            Return GlobSegmentTree.SegmentList
        End Get
    End Property

    Public ReadOnly Property TreeVisibility As Visibility
        Get
            Return GlobSegmentTree.TreeVisibility
        End Get
    End Property

    Public Property SelectedSegment As SegmentViewModel
        Get
            Return m_SelectedSegment
        End Get
        Set(value As SegmentViewModel)
            m_SelectedSegment = value
            OnPropertyChanged("SelectedSegment")
        End Set
    End Property

    ''' <summary>
    ''' Shows only the marked folders (and their parents); shared by all selection windows.
    ''' </summary>
    Public Property DisableAll As Boolean
        Get
            Return GlobSegmentTree.SelectDisableAll
        End Get
        Set(value As Boolean)
            GlobSegmentTree.SelectDisableAll = value
            GlobSegmentTree.SetSegmentSelection()
            OnPropertyChanged("DisableAll")
        End Set
    End Property

    Public Property ShowOnStart As Boolean
        Get
            Return m_ShowOnStart
        End Get
        Set(value As Boolean)
            m_ShowOnStart = value
            Dim lst = New ServerOptionList(ServerUserOptions.UserOptions, "ShowTreeViewLst")
            If value Then
                lst.AddOption(m_Key, 0)
            Else
                lst.RemoveOption(m_Key)
            End If
            OnPropertyChanged("ShowOnStart")
        End Set
    End Property

    Public ReadOnly Property IsOk As Boolean
        Get
            Return m_IsOk
        End Get
    End Property

    Public Property CloseAction As Action
        Get
            Return m_CloseAction
        End Get
        Set(value As Action)
            m_CloseAction = value
        End Set
    End Property

    Private m_RebuildCommand As ICommand
    Public ReadOnly Property RebuildCommand As ICommand
        Get
            If m_RebuildCommand Is Nothing Then m_RebuildCommand = New RelayCommand(AddressOf GlobSegmentTree.RebuildLocalTree)
            Return m_RebuildCommand
        End Get
    End Property

    Private m_OkCommand As ICommand
    Public ReadOnly Property OkCommand As ICommand
        Get
            If m_OkCommand Is Nothing Then m_OkCommand = New RelayCommand(Sub() CloseWith(True))
            Return m_OkCommand
        End Get
    End Property

    Private m_CancelCommand As ICommand
    Public ReadOnly Property CancelCommand As ICommand
        Get
            If m_CancelCommand Is Nothing Then m_CancelCommand = New RelayCommand(Sub() CloseWith(False))
            Return m_CancelCommand
        End Get
    End Property

    Private Sub CloseWith(ok As Boolean)
        m_IsOk = ok
        If m_CloseAction IsNot Nothing Then m_CloseAction.Invoke()
    End Sub

    Private Sub SegmentTree_ListChanged()
        OnPropertyChanged("SegmentList")
    End Sub

    ''' <summary>
    ''' Selects the folder and, unless clicks are locked, raises SegmentSelect on a worker thread
    ''' (the top folders other than the top my-folder raise nothing, as in the assign window).
    ''' </summary>
    Public Sub SelectSegment(sgt As SegmentViewModel)
        SelectedSegment = sgt
        If m_IsLocked OrElse sgt Is Nothing Then Return
        If Not sgt.SegmentModel.IsTopMyFolder AndAlso GlobSegmentTree.SegmentList.Contains(sgt) Then Return
        Dim t As New System.Threading.Thread(Sub() RaiseSegmentSelect(sgt.SegmentModel))
        t.Name = "SelectSegment"
        t.Start()
    End Sub

    Private Sub RaiseSegmentSelect(sgt As SegmentModel)
        Try
            RaiseEvent SegmentSelect(Me, sgt)
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' While locked (a folder is loading), clicks select but do not load.
    ''' </summary>
    Public Sub LockSegmentClick(isLock As Boolean)
        m_IsLocked = isLock
    End Sub

    ''' <summary>
    ''' Selects and loads the folder with this id, if the tree has it.
    ''' </summary>
    Public Sub SelectStandardSegment(sgtId As Long)
        Dim sgt As SegmentViewModel = GlobSegmentTree.GetSegment(sgtId)
        If sgt IsNot Nothing Then SelectSegment(sgt)
    End Sub

    Public Sub SetTreeCheck(sgtIds() As Long)
        GlobSegmentTree.CheckAllIds(sgtIds)
    End Sub

    Public Sub AddTreeCheck(sgtId As Long)
        Dim sgt As SegmentViewModel = GlobSegmentTree.GetSegment(sgtId)
        If sgt IsNot Nothing Then sgt.IsChecked = True
    End Sub

    Public Function GetCheckedSegments() As List(Of SegmentViewModel)
        Return GlobSegmentTree.GetCheckedSegments()
    End Function

End Class
