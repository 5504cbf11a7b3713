' Backs a WPF view that lists the shared segment tree and lets the user act on one selected
' segment or add and remove ids on a segment. The tree state lives in GlobSegmentTree: the list,
' its visibility and the DisableAll flag are read and written there, so every instance shares
' them. A selection is set through SetSelectedSegment, after which the enabled flags and the
' Segment commands forward to that segment's own flags and commands. Assignment requests either
' raise AssignToSegment for outside handlers or call GlobSegmentTree.AssignOrDeassignToSgt after a
' Pms check on the segment. Drag-drop assignment and segment selection run their work on new
' background threads.
Imports System.Windows
Imports System.Windows.Input
Imports VelneZa
Imports WPFCommon

Public Class FormSegmentAssignViewModel
    Inherits BaseViewModel

#Region " Constructor "

    ''' <summary>
    ''' Reads the persisted ShowTreeViewLst option list once to seed ShowOnStart, which starts True
    ''' only if the list already holds inKey. It also subscribes to the shared tree's
    ''' SegmentListChanged event so that bindings on SegmentList are refreshed whenever the tree
    ''' raises it.
    ''' </summary>
    Sub New(inKey As Integer)
        Me.m_Key = inKey
        Dim lst = New ServerOptionList(ServerUserOptions.UserOptions, "ShowTreeViewLst")
        Me.m_ShowOnStart = lst.ContainsOption(inKey)

        AddHandler GlobSegmentTree.SegmentListChanged, AddressOf SegmentTree_ListChanged

    End Sub

#End Region

#Region " Private Variables "

    ''' <summary>
    ''' Entry used in the ShowTreeViewLst option list for this form. It is fixed at construction and
    ''' exposed read-only through Key.
    ''' </summary>
    Private m_Key As Integer = 0

    Private m_ShowOnStart As Boolean = False
    ''' <summary>
    ''' Current selection. Nothing means no segment: every Segment*Enabled flag then reads False and
    ''' every Segment...Action method does nothing.
    ''' </summary>
    Private m_SelectedSegment As SegmentViewModel = Nothing
    Private m_DisableAll As Boolean = False

#End Region

#Region " Public Propertys "

#Region " Properties "

    Public ReadOnly Property Title As String
        Get
            Return Glob4(2830)
        End Get
    End Property

    Public ReadOnly Property Icon As String
        Get
            ' Pack URI into this assembly's Images folder, so the image has to be built into the
            ' assembly as a WPF resource for the icon to load.
            Return "/SIPServerTreeWPF;component/Images/SimpleFolderAssign.png"
        End Get
    End Property

    Public ReadOnly Property Key As Integer
        Get
            Return Me.m_Key
        End Get
    End Property

    ''' <summary>
    ''' The setter stores the field, then persists the choice through ChangeShowOnStart, then
    ''' notifies, so the option list and the bound checkbox stay in step. The getter returns only
    ''' the cached field and never rereads the list.
    ''' </summary>
    Public Property ShowOnStart As Boolean
        Get
            Return Me.m_ShowOnStart
        End Get
        Set(value As Boolean)
            Me.m_ShowOnStart = value
            ChangeShowOnStart(value)
            OnPropertyChanged("ShowOnStart")
        End Set
    End Property

    Public Property SelectedSegment As SegmentViewModel
        Get
            Return Me.m_SelectedSegment
        End Get
        Set(value As SegmentViewModel)
            Me.m_SelectedSegment = value
            OnPropertyChanged("SelectedSegment")
        End Set
    End Property

    ''' <summary>
    ''' Unlike the flags below, this one depends only on whether a segment is selected, not on any
    ''' state of the segment itself.
    ''' </summary>
    Public ReadOnly Property SegmentOpenFolderEnabled As Boolean
        Get
            If Me.m_SelectedSegment Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    ''' <summary>
    ''' Each of these flags is False with no selection and otherwise mirrors the matching flag of
    ''' the selected segment. Only SetSelectedSegment and SelectSegment re-announce them, so setting
    ''' SelectedSegment on its own raises no change for these flags.
    ''' </summary>
    Public ReadOnly Property SegmentShowOnStartEnabled As Boolean
        Get
            If Me.m_SelectedSegment Is Nothing Then
                Return False
            Else
                Return Me.m_SelectedSegment.ShowOnStartEnabled
            End If
        End Get
    End Property
    Public ReadOnly Property SegmentAddEnabled As Boolean
        Get
            If Me.m_SelectedSegment Is Nothing Then
                Return False
            Else
                Return Me.m_SelectedSegment.AddEnabled
            End If
        End Get
    End Property

    Public ReadOnly Property SegmentDeleteEnabled As Boolean
        Get
            If Me.m_SelectedSegment Is Nothing Then
                Return False
            Else
                Return Me.m_SelectedSegment.DeleteEnabled
            End If
        End Get
    End Property

    Public ReadOnly Property SegmentRenameEnabled As Boolean
        Get
            If Me.m_SelectedSegment Is Nothing Then
                Return False
            Else
                Return Me.m_SelectedSegment.RenameEnabled
            End If
        End Get
    End Property

    Public ReadOnly Property SegmentCopyEnabled As Boolean
        Get
            If Me.m_SelectedSegment Is Nothing Then
                Return False
            Else
                Return Me.m_SelectedSegment.CopyEnabled
            End If
        End Get
    End Property

    Public ReadOnly Property SegmentPasteEnabled As Boolean
        Get
            If Me.m_SelectedSegment Is Nothing Then
                Return False
            Else
                Return Me.m_SelectedSegment.PasteEnabled
            End If
        End Get
    End Property

    Public ReadOnly Property SegmentCopyStructureEnabled As Boolean
        Get
            If Me.m_SelectedSegment Is Nothing Then
                Return False
            Else
                Return Me.m_SelectedSegment.CopyStructureEnabled
            End If
        End Get
    End Property

    Public ReadOnly Property SegmentPasteStructureEnabled As Boolean
        Get
            If Me.m_SelectedSegment Is Nothing Then
                Return False
            Else
                Return Me.m_SelectedSegment.PasteStructureEnabled
            End If
        End Get
    End Property


    Public ReadOnly Property SegmentDetailsEnabled As Boolean
        Get
            If Me.m_SelectedSegment Is Nothing Then
                Return False
            Else
                Return Me.m_SelectedSegment.DetailsEnabled
            End If
        End Get
    End Property


    Public ReadOnly Property SegmentLinkBrowserEnabled As Boolean
        Get
            If Me.m_SelectedSegment Is Nothing Then
                Return False
            Else
                Return Me.m_SelectedSegment.LinkBrowserEnabled
            End If
        End Get
    End Property

    ''' <summary>
    ''' Reads and writes the selected segment's own ShowOnStart, not this form's option. With no
    ''' selection a write is ignored and no notification is raised.
    ''' </summary>
    Public Property SegmentShowOnStart As Boolean
        Get
            If Me.m_SelectedSegment Is Nothing Then
                Return False
            Else
                Return Me.m_SelectedSegment.ShowOnStart
            End If
        End Get
        Set(value As Boolean)
            If Me.m_SelectedSegment Is Nothing Then
                Return
            Else
                Me.m_SelectedSegment.ShowOnStart = value
                OnPropertyChanged("SegmentShowOnStart")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored on the shared GlobSegmentTree, so a change affects every view of the tree.
    ''' SetSegmentSelection is called after the write so that the tree runs its selection update
    ''' with the new value already in place.
    ''' </summary>
    Public Property DisableAll As Boolean
        Get
            Return GlobSegmentTree.AssignDisableAll
        End Get
        Set(value As Boolean)
            GlobSegmentTree.AssignDisableAll = value
            GlobSegmentTree.SetSegmentSelection()
            OnPropertyChanged("DisableAll")
        End Set
    End Property

    ''' <summary>
    ''' Read straight from the shared tree. The binding refreshes only when VisiblityChanged raises
    ''' TreeVisibility.
    ''' </summary>
    Public ReadOnly Property TreeVisibility As Visibility
        Get
            Return GlobSegmentTree.TreeVisibility
        End Get
    End Property

    ''' <summary>
    ''' Passes through the shared tree's collection. SegmentTree_ListChanged re-raises this property
    ''' whenever the tree reports a list change.
    ''' </summary>
    Public ReadOnly Property SegmentList As WPFCommon.ThreadsafeObservableCollection(Of SegmentViewModel)
        Get
            Return GlobSegmentTree.SegmentList
        End Get
    End Property

#End Region

#Region " Commands "

    ''' <summary>
    ''' Each command is created on its first read and cached in the field below it, so every binding
    ''' gets the same ICommand instance. Rebuild calls the shared tree directly rather than a method
    ''' of this view model.
    ''' </summary>
    Public ReadOnly Property RebuildCommand As ICommand
        Get
            If Me.m_RebuildCommand Is Nothing Then
                Me.m_RebuildCommand = New RelayCommand(AddressOf GlobSegmentTree.RebuildLocalTree)
            End If
            Return Me.m_RebuildCommand
        End Get
    End Property
    Private m_RebuildCommand As ICommand

    Public ReadOnly Property HelpCommand As ICommand
        Get
            If Me.m_HelpCommand Is Nothing Then
                Me.m_HelpCommand = New RelayCommand(AddressOf HelpAction)
            End If
            Return Me.m_HelpCommand
        End Get
    End Property
    Private m_HelpCommand As ICommand

    ''' <summary>
    ''' Does not use a segment command: it runs SelectSegment on the current selection.
    ''' </summary>
    Public ReadOnly Property SegmentOpenFolder As ICommand
        Get
            If Me.m_SegmentOpenFolder Is Nothing Then
                Me.m_SegmentOpenFolder = New RelayCommand(AddressOf SegmentOpenFolderAction)
            End If
            Return Me.m_SegmentOpenFolder
        End Get
    End Property
    Private m_SegmentOpenFolder As ICommand

    Public ReadOnly Property SegmentAddCommand As ICommand
        Get
            If Me.m_SegmentAddCommand Is Nothing Then
                Me.m_SegmentAddCommand = New RelayCommand(AddressOf SegmentAddAction)
            End If
            Return Me.m_SegmentAddCommand
        End Get
    End Property
    Private m_SegmentAddCommand As ICommand

    Public ReadOnly Property SegmentDeleteCommand As ICommand
        Get
            If Me.m_SegmentDeleteCommand Is Nothing Then
                Me.m_SegmentDeleteCommand = New RelayCommand(AddressOf SegmentDeleteAction)
            End If
            Return Me.m_SegmentDeleteCommand
        End Get
    End Property
    Private m_SegmentDeleteCommand As ICommand

    Public ReadOnly Property SegmentRenameCommand As ICommand
        Get
            If Me.m_SegmentRenameCommand Is Nothing Then
                Me.m_SegmentRenameCommand = New RelayCommand(AddressOf SegmentRenameAction)
            End If
            Return Me.m_SegmentRenameCommand
        End Get
    End Property
    Private m_SegmentRenameCommand As ICommand

    Public ReadOnly Property SegmentCopyCommand As ICommand
        Get
            If Me.m_SegmentCopyCommand Is Nothing Then
                Me.m_SegmentCopyCommand = New RelayCommand(AddressOf SegmentCopyAction)
            End If
            Return Me.m_SegmentCopyCommand
        End Get
    End Property
    Private m_SegmentCopyCommand As ICommand

    Public ReadOnly Property SegmentPasteCommand As ICommand
        Get
            If Me.m_SegmentPasteCommand Is Nothing Then
                Me.m_SegmentPasteCommand = New RelayCommand(AddressOf SegmentPasteAction)
            End If
            Return Me.m_SegmentPasteCommand
        End Get
    End Property
    Private m_SegmentPasteCommand As ICommand

    Public ReadOnly Property SegmentCopyStructureCommand As ICommand
        Get
            If Me.m_SegmentCopyStructureCommand Is Nothing Then
                Me.m_SegmentCopyStructureCommand = New RelayCommand(AddressOf SegmentCopyStructureAction)
            End If
            Return Me.m_SegmentCopyStructureCommand
        End Get
    End Property
    Private m_SegmentCopyStructureCommand As ICommand

    Public ReadOnly Property SegmentPasteStructureCommand As ICommand
        Get
            If Me.m_SegmentPasteStructureCommand Is Nothing Then
                Me.m_SegmentPasteStructureCommand = New RelayCommand(AddressOf SegmentPasteStructureAction)
            End If
            Return Me.m_SegmentPasteStructureCommand
        End Get
    End Property
    Private m_SegmentPasteStructureCommand As ICommand

    Public ReadOnly Property SegmentDetailsCommand As ICommand
        Get
            If Me.m_SegmentDetailsCommand Is Nothing Then
                Me.m_SegmentDetailsCommand = New RelayCommand(AddressOf SegmentDetailsAction)
            End If
            Return Me.m_SegmentDetailsCommand
        End Get
    End Property
    Private m_SegmentDetailsCommand As ICommand

    Public ReadOnly Property SegmentLinkBrowserCommand As ICommand
        Get
            If Me.m_SegmentLinkBrowserCommand Is Nothing Then
                Me.m_SegmentLinkBrowserCommand = New RelayCommand(AddressOf SegmentLinkBrowserAction)
            End If
            Return Me.m_SegmentLinkBrowserCommand
        End Get
    End Property
    Private m_SegmentLinkBrowserCommand As ICommand

#End Region

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Opens a fresh ServerOptionList over the same user options and list name the constructor
    ''' uses. Checking adds Key with the value 1, and unchecking removes it. For example, with Key
    ''' 42, ticking the box adds entry 42, so the next form built with 42 starts with ShowOnStart
    ''' True.
    ''' </summary>
    Private Sub ChangeShowOnStart(newCheckState As Boolean)
        Dim lst = New ServerOptionList(ServerUserOptions.UserOptions, "ShowTreeViewLst")

        If newCheckState = True Then
            lst.AddOption(Me.m_Key, 1)
        Else
            lst.RemoveOption(Me.m_Key)
        End If
    End Sub

    ''' <summary>
    ''' A failure to open help is both reported and shown to the user in an error dialog, and it
    ''' does not propagate to the command caller.
    ''' </summary>
    Private Sub HelpAction()
        Try
            HelpLink.OpenHelp("G_Lnk_Help_SegmentAssign_")

        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            Common.Dialogs.SipDialog.Show(ex.Message, "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub SegmentOpenFolderAction()
        If Me.m_SelectedSegment IsNot Nothing Then
            SelectSegment(Me.m_SelectedSegment)
        End If
    End Sub
    ''' <summary>
    ''' The Segment...Action handlers below share one pattern: do nothing without a selection,
    ''' otherwise run the selected segment's matching command with a Nothing parameter.
    ''' </summary>
    Private Sub SegmentAddAction()
        If Me.m_SelectedSegment IsNot Nothing Then
            Me.m_SelectedSegment.AddCommand.Execute(Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Rename is the exception to that pattern: it calls RenameFolder directly with True instead of
    ''' running a command.
    ''' </summary>
    Private Sub SegmentRenameAction()
        If Me.m_SelectedSegment IsNot Nothing Then
            Me.m_SelectedSegment.RenameFolder(True)
        End If
    End Sub


    Private Sub SegmentDeleteAction()
        If Me.m_SelectedSegment IsNot Nothing Then
            Me.m_SelectedSegment.DeleteCommand.Execute(Nothing)
        End If
    End Sub

    Private Sub SegmentCopyAction()
        If Me.m_SelectedSegment IsNot Nothing Then
            Me.m_SelectedSegment.CopyCommand.Execute(Nothing)
        End If
    End Sub

    Private Sub SegmentPasteAction()
        If Me.m_SelectedSegment IsNot Nothing Then
            Me.m_SelectedSegment.PasteCommand.Execute(Nothing)
        End If
    End Sub

    Private Sub SegmentCopyStructureAction()
        If Me.m_SelectedSegment IsNot Nothing Then
            Me.m_SelectedSegment.CopyStructureCommand.Execute(Nothing)
        End If
    End Sub

    Private Sub SegmentPasteStructureAction()
        If Me.m_SelectedSegment IsNot Nothing Then
            Me.m_SelectedSegment.PasteStructureCommand.Execute(Nothing)
        End If
    End Sub

    Private Sub SegmentDetailsAction()
        If Me.m_SelectedSegment IsNot Nothing Then
            Me.m_SelectedSegment.DetailsCommand.Execute(Nothing)
        End If
    End Sub

    Private Sub SegmentLinkBrowserAction()
        If Me.m_SelectedSegment IsNot Nothing Then
            Me.m_SelectedSegment.LinkBrowserCommand.Execute(Nothing)
        End If
    End Sub

#End Region

#Region "Public Methods"

    Private Sub VisiblityChanged()
        OnPropertyChanged("TreeVisibility")
    End Sub

    Private Sub SegmentTree_ListChanged()
        OnPropertyChanged("SegmentList")
    End Sub

    ''' <summary>
    ''' The main way to change the selection. It sets the value through the property, then raises
    ''' every Segment*Enabled flag so that bound buttons re-evaluate against the new segment.
    ''' </summary>
    Public Sub SetSelectedSegment(inSegment As SegmentViewModel)
        Me.SelectedSegment = inSegment
        OnPropertyChanged("SegmentShowOnStartEnabled")
        OnPropertyChanged("SegmentAddEnabled")
        OnPropertyChanged("SegmentDeleteEnabled")
        OnPropertyChanged("SegmentRenameEnabled")
        OnPropertyChanged("SegmentCopyEnabled")
        OnPropertyChanged("SegmentPasteEnabled")
        OnPropertyChanged("SegmentCopyStructureEnabled")
        OnPropertyChanged("SegmentPasteStructureEnabled")
        OnPropertyChanged("SegmentDetailsEnabled")
        OnPropertyChanged("SegmentLinkBrowserEnabled")
        OnPropertyChanged("SegmentOpenFolderEnabled")
    End Sub


    ''' <summary>
    ''' Changes no assignment itself. It hands the segment's model and the Ctrl state to whoever
    ''' handles AssignToSegment. inSgt must not be Nothing, because its SegmentModel is read before
    ''' the event is raised.
    ''' </summary>
    Public Sub AssignOrDeassignToSgt(inSgt As SegmentViewModel, ctrlIsPressed As Boolean)
        RaiseEvent AssignToSegment(Me, inSgt.SegmentModel, ctrlIsPressed)
    End Sub

    ''' <summary>
    ''' Assigns the ids, passing True, to the segment found for sgtId, and forwards isFromThread
    ''' unchanged. Nothing happens for an unknown sgtId or a Nothing ids array. A found segment with
    ''' Pms of 1 or lower gets the Glob4(2849) error dialog instead. For example, Pms 2 with ids
    ''' {5,7} passes both ids to AssignOrDeassignToSgt with True.
    ''' </summary>
    Public Sub AssignMemIds(ids() As Integer, sgtId As Long, isFromThread As Boolean)
        Dim sgt = GlobSegmentTree.GetSegment(sgtId)
        If Not sgt Is Nothing Then
            If sgt.SegmentModel.Pms > 1 Then
                If Not ids Is Nothing Then
                    GlobSegmentTree.AssignOrDeassignToSgt(sgt, ids, True, isFromThread)
                End If
            Else
                Common.Dialogs.SipDialog.Show(Glob4(2849), "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same Pms check as AssignMemIds but passes False to remove the ids. The segment
    ''' looked up for sgtId is used without a Nothing check, so sgtId must name an existing segment.
    ''' </summary>
    Public Sub DeAssignFamIds(sgtId As Long, ids() As Integer, isFromThread As Boolean)
        Dim sgt = GlobSegmentTree.GetSegment(sgtId)
        If sgt.SegmentModel.Pms > 1 Then
            If Not ids Is Nothing Then
                GlobSegmentTree.AssignOrDeassignToSgt(sgt, ids, False, isFromThread)
            End If
        Else
            'Er geen Administrator rechten
            Common.Dialogs.SipDialog.Show(Glob4(2849), "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand)
        End If
    End Sub

    ''' <summary>
    ''' Behaves the same as DeAssignFamIds: both remove the ids through the same
    ''' AssignOrDeassignToSgt call with False.
    ''' </summary>
    Public Sub DeAssignMemIds(sgtId As Long, ids() As Integer, isFromThread As Boolean)
        Dim sgt = GlobSegmentTree.GetSegment(sgtId)
        If sgt.SegmentModel.Pms > 1 Then
            If Not ids Is Nothing Then
                GlobSegmentTree.AssignOrDeassignToSgt(sgt, ids, False, isFromThread)
            End If
        Else
            'Er geen Administrator rechten
            Common.Dialogs.SipDialog.Show(Glob4(2849), "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand)
        End If
    End Sub

    ''' <summary>
    ''' Returns at once. The work runs on a new named thread, which receives the drag arguments and
    ''' the target through the lambda.
    ''' </summary>
    Public Sub AssignMemidsDragDrop(e As DragEventArgs, targetSegment As SegmentViewModel)

        Dim T = New System.Threading.Thread(Sub() THREAD_AssignMemidsDragDrop(e, targetSegment))
        T.Name = "AssignMemidsDragDrop"
        T.Start()
    End Sub

    ''' <summary>
    ''' Runs off the calling thread, so it passes True for isFromThread. Only data stored under the
    ''' format name memIdList is used, and it has to be an Integer array, or DirectCast throws. Any
    ''' exception here is reported but not shown to the user.
    ''' </summary>
    Public Sub THREAD_AssignMemidsDragDrop(e As DragEventArgs, targetSegment As SegmentViewModel)
        Try
            If targetSegment.SegmentModel.Pms > 1 Then
                If e.Data.GetDataPresent("memIdList") Then
                    Dim ids = DirectCast(e.Data.GetData("memIdList"), Integer())
                    If Not ids Is Nothing Then
                        GlobSegmentTree.AssignOrDeassignToSgt(targetSegment, ids, True, True)
                    End If
                End If
            Else
                'Er geen Administrator rechten
                Common.Dialogs.SipDialog.Show(Glob4(2849), "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand)
            End If

        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Raises the enabled flags on the caller's thread first, then raises SegmentSelect from a new
    ''' thread. SegmentSelect handlers therefore run off the calling thread.
    ''' </summary>
    Private Sub SelectSegment(sgt As SegmentViewModel)
        OnPropertyChanged("SegmentShowOnStartEnabled")
        OnPropertyChanged("SegmentAddEnabled")
        OnPropertyChanged("SegmentDeleteEnabled")
        OnPropertyChanged("SegmentRenameEnabled")
        OnPropertyChanged("SegmentCopyEnabled")
        OnPropertyChanged("SegmentPasteEnabled")
        OnPropertyChanged("SegmentCopyStructureEnabled")
        OnPropertyChanged("SegmentPasteStructureEnabled")
        OnPropertyChanged("SegmentDetailsEnabled")
        OnPropertyChanged("SegmentLinkBrowserEnabled")

        Dim T = New System.Threading.Thread(Sub() THREAD_SelectSegment(sgt))
        T.Name = "SelectSegment"
        T.Start()
    End Sub

    ''' <summary>
    ''' A segment whose IsTopMyFolder is True always raises SegmentSelect. Any other segment raises
    ''' it only when it is not itself an item of GlobSegmentTree.SegmentList. For example, a non-top
    ''' segment found in that list raises nothing.
    ''' </summary>
    Private Sub THREAD_SelectSegment(sgt As SegmentViewModel)
        Try
            If sgt.SegmentModel.IsTopMyFolder = False Then
                If GlobSegmentTree.SegmentList.Contains(sgt) = False Then
                    RaiseEvent SegmentSelect(Me, sgt.SegmentModel)
                End If
            Else
                RaiseEvent SegmentSelect(Me, sgt.SegmentModel)
            End If

        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

#End Region

#Region "Events"

    ''' <summary>
    ''' Raised by AssignOrDeassignToSgt. Handlers receive the segment model and whether Ctrl was
    ''' held.
    ''' </summary>
    Public Event AssignToSegment(sender As FormSegmentAssignViewModel, sgt As SegmentModel, ctrlPressed As Boolean)
    ''' <summary>
    ''' Raised only from the background thread started by SelectSegment.
    ''' </summary>
    Public Event SegmentSelect(sender As FormSegmentAssignViewModel, sgt As SegmentModel)

#End Region

End Class
