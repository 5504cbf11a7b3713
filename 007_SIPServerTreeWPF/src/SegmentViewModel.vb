' Wraps one SegmentModel as a bindable node of a segment tree that is drawn in two views, an
' assign view and a select view, each with its own expansion, colour, visibility and rename-edit
' state. Most setters store a value and raise a change notification. Several getters are computed
' on each read from SegmentModel.Pms, the model's flags, and state shared through GlobSegmentTree:
' the root SegmentList, the expanded-id lists, the copy sources and the default segment. Commands
' are created lazily and either open a dialog or hand the node to GlobSegmentTree. Because Icon
' and the *Enabled values have no backing field, callers must raise IconChanged, PasteChanged or
' PasteStructChanged after changing what they read. SegmentComparer orders nodes by name, ignoring
' letter case.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports Common.Dialogs
Imports VelneZa
Imports WPFCommon

Public Class SegmentViewModel
    Inherits BaseViewModel

#Region "Properties"
    Private _segmentModel As New SegmentModel
    ''' <summary>
    ''' Assigning a new model raises only "SegmentModel"; computed bindings such as Icon, the
    ''' colours and the *Enabled flags read the model but are not re-notified here.
    ''' </summary>
    Property SegmentModel() As SegmentModel
        Get
            Return _segmentModel
        End Get
        Set(value As SegmentModel)
            _segmentModel = value
            OnPropertyChanged("SegmentModel")
        End Set
    End Property

    ''' <summary>
    ''' Recomputed on each read; the AssignControlPressed setter raises "AssignIcon" so the arrow
    ''' image swaps as soon as the flag changes.
    ''' </summary>
    ReadOnly Property AssignIcon() As String
        Get
            Dim ret As String
            If AssignControlPressed Then
                ret = "/SIPServerTreeWPF;component/Images/redarrow.png"
            Else
                ret = "/SIPServerTreeWPF;component/Images/smallarrow.png"
            End If
            Return ret
        End Get
    End Property

    Private m_SelectionMenuOpen As Boolean = False
    ''' <summary>
    ''' Opening the menu also sets SelectBorderBrush to black and closing it sets it to transparent,
    ''' so the select-view border outlines the node only while its menu is open.
    ''' </summary>
    Property SelectionMenuOpen() As Boolean
        Get
            Return m_SelectionMenuOpen
        End Get
        Set(value As Boolean)
            m_SelectionMenuOpen = value
            If value Then
                SelectBorderBrush = Brushes.Black
            Else
                SelectBorderBrush = Brushes.Transparent
            End If
            OnPropertyChanged("SelectionMenuOpen")
        End Set
    End Property

    Private m_Id As Integer = 0
    Property Id() As Integer
        Get
            Return m_Id
        End Get
        Set(value As Integer)
            m_Id = value
            OnPropertyChanged("Id")
        End Set
    End Property

    Private m_FilterId As Long = 0
    ''' <summary>
    ''' The setter also calls IconChanged, so the Icon and IsLinkVisible bindings are re-read after
    ''' every assignment, including the one made in FromSipServerSegment.
    ''' </summary>
    Property FilterId() As Long
        Get
            Return m_FilterId
        End Get
        Set(value As Long)
            m_FilterId = value
            OnPropertyChanged("FilterId")
            IconChanged()
        End Set
    End Property

    Private m_SearchId As Long = 0
    ''' <summary>
    ''' Like FilterId, each assignment also refreshes the icon bindings through IconChanged.
    ''' </summary>
    Property SearchId() As Long
        Get
            Return m_SearchId
        End Get
        Set(value As Long)
            m_SearchId = value
            OnPropertyChanged("SearchId")
            IconChanged()
        End Set
    End Property

    Private m_AssignExpanded As Boolean = False
    ''' <summary>
    ''' Mirrors the expanded state into GlobSegmentTree.AssignExpandedList by Id. Expanding node 5
    ''' adds 5 once, however many times it is set, and collapsing removes it. While AssignDisableAll
    ''' is True, only the local field changes and the shared list is left alone.
    ''' </summary>
    Property AssignExpanded() As Boolean
        Get
            Return m_AssignExpanded
        End Get
        Set(value As Boolean)
            m_AssignExpanded = value
            'Expand List control add/delete Id from expandedlist
            If (GlobSegmentTree.AssignDisableAll = False) Then
                If (value = True) Then
                    If Not GlobSegmentTree.AssignExpandedList.Contains(Id) Then
                        GlobSegmentTree.AssignExpandedList.Add(Id)
                    End If
                Else
                    If GlobSegmentTree.AssignExpandedList.Contains(Id) Then
                        GlobSegmentTree.AssignExpandedList.Remove(Id)
                    End If
                End If
            End If
            OnPropertyChanged("AssignExpanded")
        End Set
    End Property

    Private m_SelectExpanded As Boolean = False
    ''' <summary>
    ''' Same bookkeeping as AssignExpanded, but for the select view: it uses SelectExpandedList and
    ''' is skipped while SelectDisableAll is True.
    ''' </summary>
    Property SelectExpanded() As Boolean
        Get
            Return m_SelectExpanded
        End Get
        Set(value As Boolean)
            m_SelectExpanded = value
            'Expand List control add/delete Id from expandedlist
            If (GlobSegmentTree.SelectDisableAll = False) Then
                If (value = True) Then
                    If Not GlobSegmentTree.SelectExpandedList.Contains(Id) Then
                        GlobSegmentTree.SelectExpandedList.Add(Id)
                    End If
                Else
                    If GlobSegmentTree.SelectExpandedList.Contains(Id) Then
                        GlobSegmentTree.SelectExpandedList.Remove(Id)
                    End If
                End If
            End If
            OnPropertyChanged("SelectExpanded")
        End Set
    End Property

    Private m_AssignForeColor As SolidColorBrush
    ''' <summary>
    ''' With Pms below 2 the stored brush is replaced. A stored Brushes.Blue shows as LightSkyBlue,
    ''' and any other brush shows as LightSlateGray. With Pms of 2 or more, the stored brush is
    ''' returned. The Blue test compares by reference, so only the shared Brushes.Blue instance
    ''' matches.
    ''' </summary>
    Property AssignForeColor() As SolidColorBrush
        Get
            If SegmentModel.Pms < 2 And m_AssignForeColor Is Brushes.Blue Then
                Return Brushes.LightSkyBlue
            ElseIf SegmentModel.Pms < 2 Then
                Return Brushes.LightSlateGray
            Else
                Return m_AssignForeColor
            End If
        End Get
        Set(value As SolidColorBrush)
            m_AssignForeColor = value
            OnPropertyChanged("AssignForeColor")
        End Set
    End Property

    Private m_SelectForeColor As Brush
    ''' <summary>
    ''' Greyed when Pms is below 1, unless the model is flagged IsTopNtwFolder; otherwise the stored
    ''' brush is returned.
    ''' </summary>
    Property SelectForeColor() As Brush
        Get
            If SegmentModel.Pms < 1 And SegmentModel.IsTopNtwFolder = False Then
                Return Brushes.LightSlateGray
            Else
                Return m_SelectForeColor
            End If
        End Get
        Set(value As Brush)
            m_SelectForeColor = value
            OnPropertyChanged("SelectForeColor")
        End Set
    End Property

    Private m_AssignVisibility As Visibility = Visibility.Visible
    ''' <summary>
    ''' Collapsed only when Pms is below 2 and no descendant is visible in the assign view. A node
    ''' without enough Pms therefore stays shown when any child or grandchild of it is visible, so
    ''' the path to that descendant remains reachable.
    ''' </summary>
    Property AssignVisibility() As Visibility
        Get
            If SegmentModel.Pms < 2 And Not IsOneSubSegmentsVisible() Then
                Return Visibility.Collapsed
            Else
                Return m_AssignVisibility
            End If
        End Get
        Set(value As Visibility)
            m_AssignVisibility = value
            OnPropertyChanged("AssignVisibility")
        End Set
    End Property

    Private m_SelectVisibility As Visibility = Visibility.Visible
    Property SelectVisibility() As Visibility
        Get
            Return m_SelectVisibility
        End Get
        Set(value As Visibility)
            m_SelectVisibility = value
            OnPropertyChanged("SelectVisibility")
        End Set
    End Property

    Private m_IsChecked As Boolean = False
    Property IsChecked() As Boolean
        Get
            Return m_IsChecked
        End Get
        Set(value As Boolean)
            m_IsChecked = value
            OnPropertyChanged("IsChecked")
        End Set
    End Property

    ''' <summary>
    ''' Child nodes of this segment; the recursive visibility checks below walk this collection.
    ''' </summary>
    Private m_SegmentList As New ThreadsafeObservableCollection(Of SegmentViewModel)
    Property SegmentList() As ThreadsafeObservableCollection(Of SegmentViewModel)
        Get
            Return m_SegmentList
        End Get
        Set(value As ThreadsafeObservableCollection(Of SegmentViewModel))
            m_SegmentList = value
            OnPropertyChanged("SegmentList")
        End Set
    End Property


    Private m_LoadingVisiblity As Visibility = Visibility.Collapsed
    Property LoadingVisibility() As Visibility
        Get
            Return m_LoadingVisiblity
        End Get
        Set(value As Visibility)
            m_LoadingVisiblity = value
            OnPropertyChanged("LoadingVisibility")
        End Set
    End Property


    Private m_AssignBorderBrush As Brush = Brushes.Transparent
    Property AssignBorderBrush() As Brush
        Get
            Return m_AssignBorderBrush
        End Get
        Set(value As Brush)
            m_AssignBorderBrush = value
            OnPropertyChanged("AssignBorderBrush")
        End Set
    End Property

    Private _assignIconVisibility As Visibility = Visibility.Collapsed
    Property AssignIconVisiblity() As Visibility
        Get
            Return _assignIconVisibility
        End Get
        Set(value As Visibility)
            _assignIconVisibility = value
            OnPropertyChanged("AssignIconVisiblity")
        End Set
    End Property

    Private m_SelectBorderBrush As Brush = Brushes.Transparent
    Property SelectBorderBrush() As Brush
        Get
            Return m_SelectBorderBrush
        End Get
        Set(value As Brush)
            m_SelectBorderBrush = value
            OnPropertyChanged("SelectBorderBrush")
        End Set
    End Property

    Private _fontWeight As FontWeight = FontWeights.Regular
    Property FontWeight() As FontWeight
        Get
            Return _fontWeight
        End Get
        Set(value As FontWeight)
            _fontWeight = value
            OnPropertyChanged("FontWeight")
        End Set
    End Property


    ''' <summary>
    ''' No backing field: every read recomputes the path through GetSegmentIcon, which is why
    ''' raising "Icon" is enough to refresh the image.
    ''' </summary>
    ReadOnly Property Icon() As String
        Get
            Return GetIcon()
        End Get
    End Property
    Private Function GetIcon() As String
        Return GetSegmentIcon(Me)
    End Function

    ''' <summary>
    ''' Delete needs all of these: not the garbage-collector segment, not held directly in
    ''' GlobSegmentTree.SegmentList, and Pms above 2. For example, a nested node with Pms 3 gives
    ''' True, while the same node with Pms 2 gives False.
    ''' </summary>
    ReadOnly Property DeleteEnabled() As Boolean
        Get
            Dim enabled As Boolean = True
            If SegmentModel.IsGarbageCollector Then enabled = False
            If (GlobSegmentTree.SegmentList.Contains(Me)) Then enabled = False
            If SegmentModel.Pms <= 2 Then enabled = False
            Return enabled
        End Get
    End Property

    ''' <summary>
    ''' Unlike delete, there is no SegmentList check, so nodes held directly in
    ''' GlobSegmentTree.SegmentList can still receive children when Pms is above 2.
    ''' </summary>
    ReadOnly Property AddEnabled() As Boolean
        Get
            Dim enabled As Boolean = True
            If SegmentModel.IsGarbageCollector Then enabled = False
            If SegmentModel.Pms <= 2 Then enabled = False
            Return enabled
        End Get
    End Property

    ''' <summary>
    ''' This check and the link-browser, show-on-start and edit checks ignore Pms. Only the
    ''' garbage-collector flag and membership in GlobSegmentTree.SegmentList disable them.
    ''' </summary>
    ReadOnly Property DetailsEnabled() As Boolean
        Get
            Dim enabled As Boolean = True
            If SegmentModel.IsGarbageCollector Then enabled = False
            If (GlobSegmentTree.SegmentList.Contains(Me)) Then enabled = False
            Return enabled
        End Get
    End Property

    ReadOnly Property LinkBrowserEnabled() As Boolean
        Get
            Dim enabled As Boolean = True
            If SegmentModel.IsGarbageCollector Then enabled = False
            If (GlobSegmentTree.SegmentList.Contains(Me)) Then enabled = False
            Return enabled
        End Get
    End Property

    ReadOnly Property ShowOnStartEnabled() As Boolean
        Get
            Dim enabled As Boolean = True
            If SegmentModel.IsGarbageCollector Then enabled = False
            If (GlobSegmentTree.SegmentList.Contains(Me)) Then enabled = False
            Return enabled
        End Get
    End Property

    ReadOnly Property CopyEnabled() As Boolean
        Get
            Dim enabled As Boolean = True
            If SegmentModel.IsGarbageCollector Then enabled = False
            If (GlobSegmentTree.SegmentList.Contains(Me)) Then enabled = False
            If SegmentModel.Pms <= 2 Then enabled = False
            Return enabled
        End Get
    End Property

    ''' <summary>
    ''' Paste needs a copied segment that is not this node. A segment that is not member-based
    ''' cannot be pasted into a member-based one, and Pms must be above 2. The source check is
    ''' guarded separately because Or evaluates both sides. PasteChanged re-raises this value when
    ''' the copy source changes.
    ''' </summary>
    ReadOnly Property PasteEnabled() As Boolean
        Get
            Dim enabled As Boolean = True
            If SegmentModel.IsGarbageCollector Then enabled = False
            If GlobSegmentTree.SegmentToCopy Is Nothing Or GlobSegmentTree.SegmentToCopy Is Me Then enabled = False
            If Not GlobSegmentTree.SegmentToCopy Is Nothing Then
                If (GlobSegmentTree.SegmentToCopy.SegmentModel.IsMemBased = False And Me.SegmentModel.IsMemBased) Then enabled = False
            End If
            If SegmentModel.Pms <= 2 Then enabled = False
            Return enabled
        End Get
    End Property

    ReadOnly Property RenameEnabled() As Boolean
        Get
            Dim enabled As Boolean = True
            If SegmentModel.IsGarbageCollector Then enabled = False
            If (GlobSegmentTree.SegmentList.Contains(Me)) Then enabled = False
            If SegmentModel.Pms <= 2 Then enabled = False
            Return enabled
        End Get
    End Property

    ReadOnly Property CopyStructureEnabled() As Boolean
        Get
            Dim enabled As Boolean = True
            If SegmentModel.IsGarbageCollector Then enabled = False
            If (GlobSegmentTree.SegmentList.Contains(Me)) Then enabled = False
            If SegmentModel.Pms <= 2 Then enabled = False
            Return enabled
        End Get
    End Property

    ''' <summary>
    ''' Checks only the garbage-collector flag, the structure copy source and Pms. There is no
    ''' member-based or SegmentList test, unlike PasteEnabled.
    ''' </summary>
    ReadOnly Property PasteStructureEnabled() As Boolean
        Get
            Dim enabled As Boolean = True
            If SegmentModel.IsGarbageCollector Then enabled = False
            If GlobSegmentTree.SegmentStructToCopy Is Nothing Or GlobSegmentTree.SegmentStructToCopy Is Me Then enabled = False
            If SegmentModel.Pms <= 2 Then enabled = False
            Return enabled
        End Get
    End Property

    ReadOnly Property EditEnabled() As Boolean
        Get
            Dim enabled As Boolean = True
            If SegmentModel.IsGarbageCollector Then enabled = False
            If (GlobSegmentTree.SegmentList.Contains(Me)) Then enabled = False
            Return enabled
        End Get
    End Property

    ''' <summary>
    ''' The setter ignores the value passed in and toggles instead. If this node is the user's
    ''' DefaultPublicSegment, the default is set to 0; otherwise it is set to this Id. For example,
    ''' with Id 7 and default 7, the default becomes 0. Other nodes are not notified here;
    ''' StandardChanged raises their ShowOnStart and icon.
    ''' </summary>
    Property ShowOnStart() As Boolean
        Get
            Return IsStandard()
        End Get
        Set(value As Boolean)
            If IsStandard() Then
                GlobSegmentTree.SetDefaultSegment(0)
            Else
                GlobSegmentTree.SetDefaultSegment(Id)
            End If
            OnPropertyChanged("ShowOnStart")
            IconChanged()
        End Set
    End Property

    Private m_AssignControlPressed As Boolean = False
    Property AssignControlPressed() As Boolean
        Get
            Return m_AssignControlPressed
        End Get
        Set(value As Boolean)
            m_AssignControlPressed = value
            OnPropertyChanged("AssignControlPressed")
            OnPropertyChanged("AssignIcon")
        End Set
    End Property

#Region "Rename Properties"
    Private m_AssignEditVisibility As Visibility = Visibility.Collapsed
    Property AssignEditVisibility() As Visibility
        Get
            Return m_AssignEditVisibility
        End Get
        Set(value As Visibility)
            m_AssignEditVisibility = value
            OnPropertyChanged("AssignEditVisibility")
        End Set
    End Property

    Private m_AssignTextVisibility As Visibility = Visibility.Visible
    Property AssignTextVisibility() As Visibility
        Get
            Return m_AssignTextVisibility
        End Get
        Set(value As Visibility)
            m_AssignTextVisibility = value
            OnPropertyChanged("AssignTextVisibility")
        End Set
    End Property

    Private m_SelectEditVisibility As Visibility = Visibility.Collapsed
    Property SelectEditVisibility() As Visibility
        Get
            Return m_SelectEditVisibility
        End Get
        Set(value As Visibility)
            m_SelectEditVisibility = value
            OnPropertyChanged("SelectEditVisibility")
        End Set
    End Property

    Private m_SelectTextVisibility As Visibility = Visibility.Visible
    Property SelectTextVisibility() As Visibility
        Get
            Return m_SelectTextVisibility
        End Get
        Set(value As Visibility)
            m_SelectTextVisibility = value
            OnPropertyChanged("SelectTextVisibility")
        End Set
    End Property
#End Region

#End Region

#Region "Operations"

    ''' <summary>
    ''' Goes through the setters so the stored brushes are black. The colour getters return these
    ''' brushes whenever the Pms thresholds are met.
    ''' </summary>
    Public Sub New()
        AssignForeColor = Brushes.Black
        SelectForeColor = Brushes.Black
    End Sub


    ''' <summary>
    ''' The model is stored in the field directly, so no "SegmentModel" notification is raised. Id,
    ''' FilterId and SearchId are copied through their setters, which notify and refresh the icon.
    ''' </summary>
    Sub FromSipServerSegment(ByVal seg As SegmentModel)
        _segmentModel = seg
        Id = seg.Id
        FilterId = seg.FilterId
        SearchId = seg.SearchId
    End Sub

    ReadOnly Property IsLinkVisible() As Visibility
        Get
            If SegmentModel.HasSegmentLink Then
                Return Visibility.Visible
            Else
                Return Visibility.Collapsed
            End If
        End Get
    End Property

    ''' <summary>
    ''' A node counts as standard when its Id equals the current user's DefaultPublicSegment option;
    ''' both ShowOnStart and GetSegmentIcon rely on this test.
    ''' </summary>
    Private Function IsStandard() As Boolean
        If (ServerUserOptions.UserOptions.DefaultPublicSegment = Id) Then
            Return True
        Else
            Return False
        End If
    End Function

#Region "View"
    ''' <summary>
    ''' The border is outlined while the dialog is open. The scratch vm holds name, description,
    ''' search, filter and observation values taken before the dialog, while the dialog's own view
    ''' model receives the live SegmentModel.
    ''' </summary>
    Private Sub ShowDetails()
        SelectBorderBrush = Brushes.Black
        Try
            Dim dialog As FormSegmentDetails = FormSegmentDetails.Default
            Dim vm As New SegmentViewModel
            vm.SegmentModel.Name = SegmentModel.Name
            vm.SegmentModel.Description = SegmentModel.Description
            vm.SearchId = SearchId
            vm.FilterId = FilterId
            vm.SegmentModel.IsObservated = SegmentModel.IsObservated
            Dim fvm As New FormSegmentDetailsViewModel(SegmentModel, VelneZa.User.Login.ActiveUser.IsProcessServiceActive)
            fvm.ActionClose = AddressOf dialog.Close
            dialog.DataContext = fvm
            dialog.SetInstanceViewModel()
            dialog.ShowDialog()
            ' Either branch ends with the Icon binding re-evaluated, through the SearchId and
            ' FilterId setters or through IconChanged directly.
            If (fvm.RetValue <> 0) Then
                SegmentModel.Name = vm.SegmentModel.Name
                SegmentModel.Description = vm.SegmentModel.Description
                SearchId = vm.SearchId
                FilterId = vm.FilterId
                SegmentModel.IsObservated = vm.SegmentModel.IsObservated
            Else
                IconChanged()
            End If
            SelectBorderBrush = Brushes.Transparent
        Catch ex As Exception
            MsgBox("Error in function SegmentViewModel.ShowDetails: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' StartLinkBrowser returns how many links the segment has after browsing. Any count above zero
    ''' marks the model as linked, and zero clears the flag. IconChanged then re-reads IsLinkVisible
    ''' so the link marker matches.
    ''' </summary>
    Private Sub ShowLinkBrowser()
        Dim browser As SegmentLinkBrowser.Itf = New SegmentLinkBrowser.Itf()
        Dim count As Long
        Dim model = New SegmentLinkBrowser.ViewModeling.SegmentLinkBrowserViewModel(Id, VelneZa.User.Login.ActiveUser.Id)
        count = browser.StartLinkBrowser(model)

        If (count > 0) Then
            SegmentModel.HasSegmentLink = True
            IconChanged()
        Else
            SegmentModel.HasSegmentLink = False
            IconChanged()
        End If
    End Sub


    ''' <summary>
    ''' Applies the same Pms above 2 rule as AddEnabled, so the command is refused even when invoked
    ''' while the menu item is disabled. Both views are expanded before GlobSegmentTree.AddSegment
    ''' runs, so the new child appears under an open node.
    ''' </summary>
    Private Sub AddSegment()
        SelectBorderBrush = Brushes.Black
        If SegmentModel.Pms > 2 Then
            Dim dialog As FormAddSegment = New FormAddSegment()
            Dim vm As FormAddSegmentModelView = New FormAddSegmentModelView(Me.SegmentModel.IsMemBased, Me)
            vm.CloseAction = AddressOf dialog.Close
            dialog.DataContext = vm
            dialog.ShowDialog()
            If vm.IsOK Then
                AssignExpanded = True
                SelectExpanded = True
                GlobSegmentTree.AddSegment(Me, vm.Name, vm.IsMemberbased)
            End If
        Else
            SipDialog.Show(Glob4(2849), "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End If
        SelectBorderBrush = Brushes.Transparent
    End Sub

    ''' <summary>
    ''' Moving is left entirely to GlobSegmentTree, which receives this node and the target segment
    ''' id.
    ''' </summary>
    Sub MoveSegment(ByVal sgtId As Long)
        GlobSegmentTree.MoveServerSegmentAsync(Me, sgtId)
    End Sub

    Sub StandardChanged()
        OnPropertyChanged("ShowOnStart")
        IconChanged()
    End Sub


    ''' <summary>
    ''' Call this after changing anything GetSegmentIcon or IsLinkVisible reads, such as search,
    ''' observation, link state or the default segment. Both values are computed and have no setter
    ''' of their own that would notify.
    ''' </summary>
    Sub IconChanged()
        OnPropertyChanged("Icon")
        OnPropertyChanged("IsLinkVisible")
    End Sub

    Sub PasteChanged()
        OnPropertyChanged("PasteEnabled")
    End Sub

#Region "Command"
    Private m_DetailCommand As ICommand
    ''' <summary>
    ''' Each command is built on first read and cached, so bindings receive the same instance every
    ''' time. This pattern repeats for every command below.
    ''' </summary>
    Public Overloads ReadOnly Property DetailsCommand() As ICommand
        Get
            If m_DetailCommand Is Nothing Then m_DetailCommand = New RelayCommand(AddressOf Me.ShowDetails)
            Return m_DetailCommand
        End Get
    End Property

    Private m_LinkBrowserCommand As ICommand
    Public Overloads ReadOnly Property LinkBrowserCommand() As ICommand
        Get
            If m_LinkBrowserCommand Is Nothing Then m_LinkBrowserCommand = New RelayCommand(AddressOf Me.ShowLinkBrowser)
            Return m_LinkBrowserCommand
        End Get
    End Property


    Private m_AddSegmentCommand As ICommand
    Public Overloads ReadOnly Property AddCommand() As ICommand
        Get
            If m_AddSegmentCommand Is Nothing Then m_AddSegmentCommand = New RelayCommand(AddressOf Me.AddSegment)
            Return m_AddSegmentCommand
        End Get
    End Property
#Region "Rename"
    Private m_RenameCommand As ICommand
    Public Overloads ReadOnly Property RenameCommand() As ICommand
        Get
            If m_RenameCommand Is Nothing Then m_RenameCommand = New RelayCommand(AddressOf Me.RenameFolder)
            Return m_RenameCommand
        End Get
    End Property
#End Region

    ' Copy Segment
    Private m_CopyCommand As ICommand
    Public Overloads ReadOnly Property CopyCommand() As ICommand
        Get
            If m_CopyCommand Is Nothing Then m_CopyCommand = New RelayCommand(AddressOf Me.CopyAction)
            Return m_CopyCommand
        End Get
    End Property

    Private m_PasteCommand As ICommand
    Public Overloads ReadOnly Property PasteCommand() As ICommand
        Get
            If m_PasteCommand Is Nothing Then m_PasteCommand = New RelayCommand(AddressOf Me.PasteAction)
            Return m_PasteCommand
        End Get
    End Property

    Private Sub CopyAction()
        GlobSegmentTree.SetCopySegment(Me)
    End Sub

    Private Sub PasteAction()
        GlobSegmentTree.PasteSegment(Me)
    End Sub

    Private m_CopyStructCommand As ICommand
    Public Overloads ReadOnly Property CopyStructureCommand() As ICommand
        Get
            If m_CopyStructCommand Is Nothing Then m_CopyStructCommand = New RelayCommand(AddressOf Me.CopyStructAction)
            Return m_CopyStructCommand
        End Get
    End Property

    Private m_PasteStructCommand As ICommand
    Public Overloads ReadOnly Property PasteStructureCommand() As ICommand
        Get
            If m_PasteStructCommand Is Nothing Then m_PasteStructCommand = New RelayCommand(AddressOf Me.PasteStructAction)
            Return m_PasteStructCommand
        End Get
    End Property

    Private _deleteSegmentCommand As ICommand
    Public Overloads ReadOnly Property DeleteCommand() As ICommand
        Get
            If (_deleteSegmentCommand Is Nothing) Then
                _deleteSegmentCommand = New RelayCommand(AddressOf Command_DeleteSegment)
            End If
            Return _deleteSegmentCommand
        End Get
    End Property
    ''' <summary>
    ''' Deletion is delegated to GlobSegmentTree with this node.
    ''' </summary>
    Private Sub Command_DeleteSegment()
        GlobSegmentTree.DeleteSegmentAsync(Me)
    End Sub
#End Region


#End Region

    ''' <summary>
    ''' Builds a separate SegmentModel with the same Id, parent, Pms, count, member-based and
    ''' garbage-collector values, then copies the text fields and the observation flag. SearchId and
    ''' FilterId come from this view model rather than the model. HasSegmentLink and IsTopNtwFolder
    ''' are not carried over.
    ''' </summary>
    Function CloneServerSegment() As SegmentModel
        Dim cpysgt As SegmentModel = New SegmentModel(Id, SegmentModel.ParId, SegmentModel.Pms, SegmentModel.Count, SegmentModel.IsMemBased, SegmentModel.IsGarbageCollector)
        cpysgt.Name = SegmentModel.Name
        cpysgt.Description = SegmentModel.Description
        cpysgt.Comment = SegmentModel.Comment
        cpysgt.SearchId = SearchId
        cpysgt.FilterId = FilterId
        cpysgt.IsObservated = SegmentModel.IsObservated
        Return cpysgt
    End Function

    'Paste Structure
    Private Sub PasteStructAction()
        GlobSegmentTree.PasteStructSegment(Me)
    End Sub

    Private Sub CopyStructAction()
        GlobSegmentTree.SetCopyStructSegment(Me)
    End Sub

    Sub PasteStructChanged()
        OnPropertyChanged("PasteStructureEnabled")
    End Sub

    ''' <summary>
    ''' Branch order sets precedence: standard with observed and search, then standard with search,
    ''' standard with observed, observed with search, search alone, observed alone, standard alone,
    ''' plain. For example, a standard, observed node with a critical search gets
    ''' SearchFilterStandardFolderCritical. A non-standard node that is observed and has no search
    ''' gets FilterFolder, whether or not it is member-based.
    ''' </summary>
    Public Shared Function GetSegmentIcon(ByVal s As SegmentViewModel) As String
        If (s.IsStandard() And s.SegmentModel.IsObservated And s.SegmentModel.HasSearch()) Then
            If s.SegmentModel.IsCriticalSearch Then
                Return "/SIPServerTreeWPF;component/Images/SearchFilterStandardFolderCritical.png"
            Else
                Return "/SIPServerTreeWPF;component/Images/SearchFilterStandardFolder.png"
            End If
        ElseIf (s.IsStandard() And s.SegmentModel.HasSearch()) Then
            If s.SegmentModel.IsMemBased Then
                If s.SegmentModel.IsCriticalSearch Then
                    Return "/SIPServerTreeWPF;component/Images/SearchStandardFolderAppCritical.png"
                Else
                    Return "/SIPServerTreeWPF;component/Images/SearchStandardFolderApp.png"
                End If
            Else
                If s.SegmentModel.IsCriticalSearch Then
                    Return "/SIPServerTreeWPF;component/Images/SearchStandardFolderCritical.png"
                Else
                    Return "/SIPServerTreeWPF;component/Images/SearchStandardFolder.png"
                End If
            End If
        ElseIf (s.IsStandard() And s.SegmentModel.IsObservated) Then
            Return "/SIPServerTreeWPF;component/Images/FilterStandardFolder.png"
        ElseIf (s.SegmentModel.HasSearch() And s.SegmentModel.IsObservated) Then
            If s.SegmentModel.IsCriticalSearch Then
                Return "/SIPServerTreeWPF;component/Images/SearchFilterFolderCritical.png"
            Else
                Return "/SIPServerTreeWPF;component/Images/SearchFilterFolder.png"
            End If
        ElseIf s.SegmentModel.HasSearch Then
            If s.SegmentModel.IsMemBased Then
                If s.SegmentModel.IsCriticalSearch Then
                    Return "/SIPServerTreeWPF;component/Images/SearchFolderAppCritical.png"
                Else
                    Return "/SIPServerTreeWPF;component/Images/SearchFolderApp.png"
                End If
            Else
                If s.SegmentModel.IsCriticalSearch Then
                    Return "/SIPServerTreeWPF;component/Images/SearchFolderCritical.png"
                Else
                    Return "/SIPServerTreeWPF;component/Images/SearchFolder.png"
                End If
            End If
        ElseIf s.SegmentModel.IsObservated Then
            Return "/SIPServerTreeWPF;component/Images/FilterFolder.png"
        ElseIf s.IsStandard() Then
            If (s.SegmentModel.IsMemBased) Then
                Return "/SIPServerTreeWPF;component/Images/DefaultFolderApp.png"
            Else
                Return "/SIPServerTreeWPF;component/Images/DefaultFolder.png"
            End If
        Else
            If s.SegmentModel.IsMemBased Then
                Return "/SIPServerTreeWPF;component/Images/SimpleFolderApp.png"
            Else
                Return "/SIPServerTreeWPF;component/Images/SimpleFolder.png"
            End If
        End If
    End Function

    ''' <summary>
    ''' The same three gates as RenameEnabled. When all pass, the select view swaps its text block
    ''' for the edit box; otherwise nothing changes.
    ''' </summary>
    Private Sub RenameFolder()
        If Not SegmentModel.IsGarbageCollector Then
            If Not GlobSegmentTree.SegmentList.Contains(Me) Then
                If (SegmentModel.Pms > 2) Then
                    SelectEditVisibility = Visibility.Visible
                    SelectTextVisibility = Visibility.Collapsed
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same gates as the parameterless form, but the caller chooses whether the assign view or the
    ''' select view enters edit mode.
    ''' </summary>
    Sub RenameFolder(ByVal isFromAssign As Boolean)
        If Not SegmentModel.IsGarbageCollector Then
            If Not GlobSegmentTree.SegmentList.Contains(Me) Then
                If (SegmentModel.Pms > 2) Then
                    If isFromAssign Then
                        AssignEditVisibility = Visibility.Visible
                        AssignTextVisibility = Visibility.Collapsed
                    Else
                        SelectEditVisibility = Visibility.Visible
                        SelectTextVisibility = Visibility.Collapsed
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' A name containing "#" is refused with an error dialog, and lastNme is written back into the
    ''' model so the edit reverts. newNme must not be Nothing, because Contains is called on it.
    ''' Otherwise the new name is sent through SetSegmentDetails only for nodes with Pms above 2
    ''' that are not the garbage collector and are not held in GlobSegmentTree.SegmentList; this
    ''' method does not set SegmentModel.Name itself.
    ''' </summary>
    Sub SetNewName(ByVal newNme As String, ByVal lastNme As String)
        If newNme.Contains("#") Then
            SipDialog.Show(Glob4(5160), "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            SegmentModel.Name = lastNme
            Exit Sub
        End If
        If SegmentModel.Pms > 2 AndAlso Not SegmentModel.IsGarbageCollector Then
            If Not GlobSegmentTree.SegmentList.Contains(Me) Then
                GlobSegmentTree.SetSegmentDetails(Id, False, True, False, False, False, False, newNme, False, SegmentModel.Comment, SegmentModel.Description, Nothing, Nothing, False)
            End If
        End If
    End Sub

#Region "Joins"
    ''' <summary>
    ''' True when any descendant, at any depth, reports AssignVisibility as Visible. For example, a
    ''' child with Pms 1 whose grandchild has Pms 3 is visible through that grandchild, which in
    ''' turn keeps this node visible. The loop visits every child without stopping early.
    ''' </summary>
    Private Function IsOneSubSegmentsVisible() As Boolean
        Dim subTableVisible As Boolean = False
        For Each Sgt As SegmentViewModel In SegmentList
            If IsSubSegmentVisible(Sgt.SegmentList) Then subTableVisible = True
            If Sgt.AssignVisibility = Visibility.Visible Then subTableVisible = True
        Next
        Return subTableVisible
    End Function

    ''' <summary>
    ''' Recursive helper for one list; an empty list returns False. Each child's AssignVisibility
    ''' getter may itself walk that child's subtree again.
    ''' </summary>
    Private Function IsSubSegmentVisible(ByVal Lst As ThreadsafeObservableCollection(Of SegmentViewModel)) As Boolean
        Dim subTableVisible As Boolean = False
        For Each Sgt As SegmentViewModel In Lst
            If IsSubSegmentVisible(Sgt.SegmentList) Then subTableVisible = True
            If Sgt.AssignVisibility = Visibility.Visible Then subTableVisible = True
        Next
        Return subTableVisible
    End Function

#End Region

#End Region

End Class

''' <summary>
''' Orders nodes by comparing upper-cased names with Visual Basic string operators, so names that
''' differ only in case compare equal and return 0. For example, "alpha" against "Beta" compares
''' "ALPHA" with "BETA" and returns -1. A Name of Nothing throws when ToUpper is called.
''' </summary>
Public Class SegmentComparer
    Implements IComparer(Of SegmentViewModel)

    Public Function Compare(x As SegmentViewModel, y As SegmentViewModel) As Integer Implements System.Collections.Generic.IComparer(Of SegmentViewModel).Compare
        If x.SegmentModel.Name.ToUpper > y.SegmentModel.Name.ToUpper Then
            Return 1
        ElseIf y.SegmentModel.Name.ToUpper > x.SegmentModel.Name.ToUpper Then
            Return -1
        Else
            Return 0
        End If
    End Function
End Class
