' Backs an evaluation window for one document, member and family: it shows a family comment,
' additional field values and the document comments with their statuses, and lets the user add or
' edit them. Update_Async first settles pending edits by asking to save or cancel. It then
' recomputes the read-only mode, stores the ids and title, and starts a background thread that
' loads the family comment, fields and comments. Property setters and ValueChanged set two edit
' flags, and Save and Cancel clear them. Save writes the comment, then the family comment, then
' the fields, and reports each change through an event.
Imports System.Windows
Imports System.Windows.Input

Imports SIP.Core.CorporateAbstract
Imports Common
Imports Common.Comparers
Imports Common.Forms
Imports VelneZa
Imports Shortcuts
Imports WPFCommon
Namespace Evaluation
    ''' <summary>
    ''' Implements IFieldValueChanged because LoadAddFld passes Me to each field view model, which
    ''' reports edits back through ValueChanged.
    ''' </summary>
    Public Class EvaluationWindowViewModel_Obsolete
        Inherits WPFCommon.BaseViewModel
        Implements AdditionalFields.IFieldValueChanged
        ''' <summary>
        ''' Raised by SaveFamComment only after the upload returns, carrying the new text.
        ''' </summary>
        Public Event FamCommentChanged(ByVal famId As Integer, ByVal memId As Integer, ByVal newCmt As String)
        ''' <summary>
        ''' Raised after a comment is added or edited, with the chosen status and the document's
        ''' highest status as read from the server afterwards; isDelete is always False in this
        ''' class.
        ''' </summary>
        Public Event DocCmtStatChanged(famId As Integer, memId As Integer, docId As Integer, cmtId As Integer,
                                       s As VelneZa.Evaluation.Status.Model, sHighest As VelneZa.Evaluation.Status.Model, isDelete As Boolean)
        ''' <summary>
        ''' Raised only when SaveChangedFields reports success and its changed-data list is not
        ''' empty.
        ''' </summary>
        Public Event AddFldChanged(ByVal famId As Long, ByVal memId As Long, ByVal docId As Long,
                                   ByVal chngAddFldData As AdditionalFieldDataList)
        ''' <summary>
        ''' The move events are only raised here; the host does the navigation.
        ''' </summary>
        Public Event MoveForeward()
        Public Event MoveBackward()


        ''' <summary>
        ''' LoadAddFld replaces this collection with a new instance on each load, so bindings must
        ''' follow the AddFields notification.
        ''' </summary>
        Private _additionalFields As ThreadsafeObservableCollection(Of AdditionalFields.ValueViewModel)

        Private _status As ThreadsafeObservableCollection(Of StatusViewModel)
        Private _comments As ThreadsafeObservableCollection(Of ViewModel)
        ''' <summary>
        ''' When set, AddComment updates this existing comment instead of creating a new one.
        ''' </summary>
        Private _selectedComment As ViewModel
        ''' <summary>
        ''' Set only by text edits and field edits. Together with _isEditMode it decides whether
        ''' Update_Async prompts to save; choosing only a status sets _isEditMode but not this flag,
        ''' so the change is cancelled without a prompt.
        ''' </summary>
        Private _somethingChanged As Boolean = False
        ''' <summary>
        ''' Its value is what the Save and Cancel commands return from their can-execute checks.
        ''' </summary>
        Private _isEditMode As Boolean = False
        Private _statusDropDownOpen As Boolean = False
        Private _selectedStatus As StatusViewModel
        Private _loadingVisibility As Visibility = Visibility.Collapsed
        ''' <summary>
        ''' Set by SetMode and read only by AddEditVisibility.
        ''' </summary>
        Private _isReadonly As Boolean = False
        ''' <summary>
        ''' Baseline family comment from the last load or upload: Cancel restores it and
        ''' SaveFamComment compares against it to skip unchanged uploads.
        ''' </summary>
        Private _startFamComment As String
        Private _famComment As String
        Private _commentText As String
        Private _windowTitle As String
        Private _commentEditEnabled As Boolean = False
        ''' <summary>
        ''' Stored by Update_Async before the load thread starts. _memId keys the family comment and
        ''' comment list, and _docId keys the additional fields and new comments.
        ''' </summary>
        Private _docId, _memId, _famId As Integer
        Private _showProcess As Boolean
        Private _showTask As Boolean
        Private _showOrganisationUnit As Boolean
        ''' <summary>
        ''' Shortcut keys and modifiers are read once, in the constructor, from the user's shortcut
        ''' settings.
        ''' </summary>
        Private _moveForewardKey As Key
        Private _moveBackwardKey As Key
        Private _moveForewardModifiers As ModifierKeys
        Private _moveBackwardModifiers As ModifierKeys


        Public ReadOnly Property AddEditVisibility As Visibility
            Get
                If _isReadonly = True Then Return Visibility.Collapsed
                Return Visibility.Visible
            End Get
        End Property

        Public ReadOnly Property Status As ThreadsafeObservableCollection(Of StatusViewModel)
            Get
                Return _status
            End Get
        End Property

        Public ReadOnly Property AddFields As ThreadsafeObservableCollection(Of AdditionalFields.ValueViewModel)
            Get
                Return _additionalFields
            End Get
        End Property

        ''' <summary>
        ''' Hidden only in regular start mode, visible in any other start mode.
        ''' </summary>
        Public ReadOnly Property TaskVisibility As Visibility
            Get
                If User.Login.StartMode = User.InavStartType.Regular Then
                    Return Visibility.Collapsed
                End If
                Return Visibility.Visible
            End Get
        End Property

        Public ReadOnly Property Comments As ThreadsafeObservableCollection(Of ViewModel)
            Get
                Return _comments
            End Get
        End Property

        ''' <summary>
        ''' The setter marks edit mode but not _somethingChanged.
        ''' </summary>
        Public Property SelectedStatus As StatusViewModel
            Get
                Return _selectedStatus
            End Get
            Set(ByVal value As StatusViewModel)
                _selectedStatus = value
                _isEditMode = True
                OnPropertyChanged("SelectedStatus")
            End Set
        End Property
        ''' <summary>
        ''' Selecting a comment loads its text and status into the edit fields.
        ''' </summary>
        Public Property SelectedComment As ViewModel
            Get
                Return _selectedComment
            End Get
            Set(value As ViewModel)
                _selectedComment = value
                If _selectedComment IsNot Nothing Then
                    ' Writes the backing fields directly, so the CommentText setter's edit flags
                    ' are not raised by merely selecting.
                    _commentText = _selectedComment.Model.Text
                    _selectedStatus = New StatusViewModel(_selectedComment.Model.Status)
                    OnPropertiesChanged("SelectedStatus", "CommentText")
                End If
                ' Runs for any assignment, including Nothing, so a super admin gets the edit area
                ' open on every selection change.
                If User.Login.ActiveUser.SuperAdmin Then
                    CommentEditEnabled = True
                    _isEditMode = True
                End If
            End Set
        End Property

        Public Property CommentEditEnabled As Boolean
            Get
                Return _commentEditEnabled
            End Get
            Set(value As Boolean)
                _commentEditEnabled = value
                OnPropertyChanged("CommentEditEnabled")
            End Set
        End Property
        Public Property FamComment As String
            Get
                Return _famComment
            End Get
            Set(value As String)
                _famComment = value
                _isEditMode = True
                _somethingChanged = True
                OnPropertyChanged("FamComment")
            End Set
        End Property

        Public Property CommentText As String
            Get
                Return _commentText
            End Get
            Set(value As String)
                _commentText = value
                _isEditMode = True
                _somethingChanged = True
                OnPropertyChanged("CommentText")
            End Set
        End Property
        Public Property StatusDropDownOpen As Boolean
            Get
                Return _statusDropDownOpen
            End Get
            Set(ByVal value As Boolean)
                _statusDropDownOpen = value
                OnPropertyChanged("StatusDropDownOpen")
            End Set
        End Property

        ''' <summary>
        ''' EvaluationVisibility is derived from this field, so both names are raised.
        ''' </summary>
        Public Property LoadingVisibility As Visibility
            Get
                Return _loadingVisibility
            End Get
            Set(ByVal value As Visibility)
                _loadingVisibility = value
                OnPropertiesChanged("LoadingVisibility", "EvaluationVisibility")
            End Set
        End Property
        Public Property WindowTitle As String
            Get
                Return _windowTitle
            End Get
            Set(ByVal value As String)
                _windowTitle = value
                OnPropertyChanged("WindowTitle")
            End Set
        End Property

        ''' <summary>
        ''' The inverse of LoadingVisibility: the evaluation area shows only when loading is
        ''' Collapsed, and a Hidden loading state also collapses it.
        ''' </summary>
        Public ReadOnly Property EvaluationVisibility As Visibility
            Get
                If _loadingVisibility = Visibility.Collapsed Then
                    Return Visibility.Visible
                End If
                Return Visibility.Collapsed
            End Get
        End Property

        Public ReadOnly Property ShowProcess As Boolean
            Get
                Return _showProcess
            End Get
        End Property

        Public ReadOnly Property ShowTask As Boolean
            Get
                Return _showTask
            End Get
        End Property

        Public ReadOnly Property ShowOrganisationUnit As Boolean
            Get
                Return _showOrganisationUnit
            End Get
        End Property

        ''' <summary>
        ''' These visibility mirrors change only through the toggle methods, which raise both the
        ''' flag and the visibility names.
        ''' </summary>
        Public ReadOnly Property ShowProcessVisibility As Visibility
            Get
                If ShowProcess = True Then Return Visibility.Visible
                Return Visibility.Collapsed
            End Get
        End Property

        Public ReadOnly Property ShowTaskVisibility As Visibility
            Get
                If ShowTask = True Then Return Visibility.Visible
                Return Visibility.Collapsed
            End Get
        End Property

        Public ReadOnly Property ShowOrganisationUnitVisibility As Visibility
            Get
                If ShowOrganisationUnit = True Then Return Visibility.Visible
                Return Visibility.Collapsed
            End Get
        End Property

        Public ReadOnly Property MoveForewardKey As Key
            Get
                Return _moveForewardKey
            End Get
        End Property

        Public ReadOnly Property MoveBackwardKey As Key
            Get
                Return _moveBackwardKey
            End Get
        End Property
        Public ReadOnly Property MoveForewardModifiers As ModifierKeys
            Get
                Return _moveForewardModifiers
            End Get
        End Property

        Public ReadOnly Property MoveBackwardModifiers As ModifierKeys
            Get
                Return _moveBackwardModifiers
            End Get
        End Property


        ''' <summary>
        ''' The constructor wires the commands, reads the shortcuts, creates the collections and
        ''' reads the display options.
        ''' </summary>
        Public Sub New()
            Me.ShowHistoryCommand = New RelayCommand(Sub() ShowFamCommentHistory())
            Me.SaveCommand = New RelayCommand(Sub() Save(), Function() _isEditMode)
            Me.CancelCommand = New RelayCommand(Sub() Cancel(), Function() _isEditMode)
            ' Opens the edit area and status dropdown without clearing SelectedComment, so a
            ' still-selected comment is what AddComment will edit.
            Me.NewCommentCommand = New RelayCommand(Sub()
                                                        CommentEditEnabled = True
                                                        StatusDropDownOpen = True
                                                        _isEditMode = True
                                                    End Sub)

            Me.ToggleShowProcessCommand = New RelayCommand(Sub() ToggleShowProcess())
            Me.ToggleShowTaskCommand = New RelayCommand(Sub() ToggleShowTask())
            Me.ToggleShowOrganisationUnitCommand = New RelayCommand(Sub() ToggleShowOrganisationUnit())

            Me.MoveBackwardCommand = New RelayCommand2(Sub() DoMoveBackward())
            Me.MoveForewardCommand = New RelayCommand2(Sub() DoMoveForeward())
            Dim shortcuts As New ShortcutList
            shortcuts.FromXml(ServerUserOptions.UserOptions.ValClob("Shortcuts"))
            ' The same KeyData value from one shortcut entry is split into a WPF key and its
            ' modifier keys.
            _moveForewardKey = GetInputKey(shortcuts.GetFromType(ShortcutType.NEXT_PATENT).KeyData)
            _moveForewardModifiers = GetInputModifiers(shortcuts.GetFromType(ShortcutType.NEXT_PATENT).KeyData)
            _moveBackwardKey = GetInputKey(shortcuts.GetFromType(ShortcutType.PREV_PATENT).KeyData)
            _moveBackwardModifiers = GetInputModifiers(shortcuts.GetFromType(ShortcutType.PREV_PATENT).KeyData)

            _comments = New ThreadsafeObservableCollection(Of ViewModel)
            _status = New ThreadsafeObservableCollection(Of StatusViewModel)
            _additionalFields = New ThreadsafeObservableCollection(Of AdditionalFields.ValueViewModel)
            ' A display option missing from the user options defaults to shown (True).
            With ServerUserOptions.UserOptions
                If .ContainsKey("evaluation_showprocess") Then
                    _showProcess = .ValBool("evaluation_showprocess")
                Else
                    _showProcess = True
                End If

                If .ContainsKey("evaluation_showtask") Then
                    _showTask = .ValBool("evaluation_showtask")
                Else
                    _showTask = True
                End If

                If .ContainsKey("evaluation_showorganisationunit") Then
                    _showOrganisationUnit = .ValBool("evaluation_showorganisationunit")
                Else
                    _showOrganisationUnit = True
                End If

            End With
        End Sub

        ''' <summary>
        ''' Only recomputes the read-only mode; nothing is reloaded.
        ''' </summary>
        Public Sub Update()
            SetMode()
        End Sub
        ''' <summary>
        ''' Called when the window switches to a document: pending edits are resolved before the ids
        ''' change, so a save still targets the previous document.
        ''' </summary>
        Public Sub Update_Async(ByVal docId As Integer, ByVal memId As Integer, ByVal famId As Integer,
                                ByVal cc As String, ByVal docNo As String, ByVal kd As String)
            ' Any exception from the prompt, save, cancel, mode check or thread start is caught
            ' here and dropped without a message.
            Try
                ' A prompt appears only when both flags are set; otherwise edits are discarded
                ' through Cancel.
                If _isEditMode = True AndAlso _somethingChanged = True Then
                    Dim msg As New DialogBox
                    msg.ShowYesNo(LngSelect.My.Resources.strings.saveChanges & "?")
                    ' Any answer other than Yes discards the changes.
                    If msg.ClickedButton Is msg.Buttons.Yes Then
                        Save()
                    Else
                        Cancel()
                    End If
                Else
                    Cancel()
                End If
                ' Edit rights depend on the start mode and active task, so they are recomputed
                ' before each load.
                SetMode()

                _docId = docId : _memId = memId : _famId = famId
                ' No separators are inserted: cc "X", docNo "123" and kd "Y" give the comment
                ' history text followed by " - X123Y".
                WindowTitle = LngSelect.My.Resources.strings.commentHistory & " - " & cc & docNo & kd
                ' The method returns without waiting; loading runs off the calling thread, and the
                ' collections are of the thread-safe observable type.
                Dim t As New System.Threading.Thread(Sub() DoUpdate())
                t.Name = "EvaluationWindowViewModel::DoUpdate"
                t.Start()
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Starts read-only and unlocks only for known cases. Normal mode is always editable. Task
        ''' mode is editable only for a task of type task whose action flags include EvaluateOptional or
        ''' Evaluate. Research mode is editable only when the research task lists at least one
        ''' status.
        ''' </summary>
        Private Sub SetMode()
            _isReadonly = True
            If User.Login.StartMode = User.InavStartType.Regular Then
                _isReadonly = False
            ElseIf User.Login.StartMode = User.InavStartType.TaskProject Then
                If VelneZa.Tasks.TaskManager.ActiveTask.Type = VelneZa.Tasks.BaseTask.TaskType.task Then
                    With DirectCast(VelneZa.Tasks.TaskManager.ActiveTask, VelneZa.Tasks.Task)
                        ' Bit-mask tests. For example, an action type holding Evaluate plus other
                        ' flags still passes the second test.
                        If (.TaskActionType And VelneZa.Tasks.TaskActionType.EvaluateOptional) = VelneZa.Tasks.TaskActionType.EvaluateOptional OrElse
                           (.TaskActionType And VelneZa.Tasks.TaskActionType.Evaluate) = VelneZa.Tasks.TaskActionType.Evaluate Then
                            _isReadonly = False
                        End If
                    End With
                End If
            ElseIf User.Login.StartMode = User.InavStartType.ResearchTask Then
                If DirectCast(VelneZa.Tasks.TaskManager.ActiveTask, VelneZa.Tasks.Research.ResearchTask).DocCmtStatus.Any Then
                    _isReadonly = False
                End If
            End If
        End Sub

        Private Sub DoUpdate()
            Try
                ' Locking on Me serializes load threads started by quick successive calls, so one
                ' load's clears and adds do not interleave with another's.
                SyncLock Me
                    LoadingVisibility = Visibility.Visible
                    LoadFamComment()
                    LoadAddFld()
                    LoadComments()
                    LoadingVisibility = Visibility.Collapsed
                End SyncLock
            Catch ex As Exception
                ' A failed load is shown, and the evaluation area comes back with what was loaded.
                LoadingVisibility = Visibility.Collapsed
                MsgBox(ex.Message)
            End Try
        End Sub

        Private Sub LoadFamComment()
            ' The backing field is set directly so that loading does not mark the view model as
            ' edited.
            _famComment = ServerFamComment.GetComment(_memId)
            _startFamComment = _famComment
            OnPropertyChanged("FamComment")
        End Sub

        Private Sub LoadComments()
            ' Both lists are cleared first, so repeated loads do not duplicate entries.
            Comments.Clear()
            Status.Clear()

            Dim allStatus As New Dictionary(Of Integer, VelneZa.Evaluation.Status.Model)
            ' GetComments also fills allStatus, keyed by status id, which the filters below draw
            ' from.
            Dim allComments As List(Of VelneZa.Evaluation.Model) = VelneZa.Evaluation.Manager.GetComments(_memId, allStatus)


            For Each cmt As VelneZa.Evaluation.Model In allComments
                Comments.Add(New ViewModel(cmt))
            Next

            Dim allowedStatus As New List(Of StatusViewModel)
            ' In task mode a status is offered only if its id is a key of the task's DocCmtStatus
            ' map; other task types offer none.
            If User.Login.StartMode = User.InavStartType.TaskProject AndAlso
                VelneZa.Tasks.TaskManager.ActiveTask.Type = VelneZa.Tasks.BaseTask.TaskType.task Then
                For Each s As VelneZa.Evaluation.Status.Model In allStatus.Values
                    If DirectCast(VelneZa.Tasks.TaskManager.ActiveTask, VelneZa.Tasks.Task).DocCmtStatus.ContainsKey(s.Id) Then
                        allowedStatus.Add(New StatusViewModel(s))
                    End If
                Next
            ElseIf User.Login.StartMode = User.InavStartType.Regular Then
                For Each s As VelneZa.Evaluation.Status.Model In allStatus.Values
                    ' In regular mode a status is offered only when Pms is above 1: Pms 1 is left
                    ' out, Pms 2 is offered.
                    If s.Pms > 1 Then
                        allowedStatus.Add(New StatusViewModel(s))
                    End If
                Next
            ElseIf User.Login.StartMode = User.InavStartType.ResearchTask Then
                For Each s As VelneZa.Evaluation.Status.Model In allStatus.Values
                    ' In research mode a status is offered only if its id is contained in the
                    ' task's DocCmtStatus. Any other start mode offers no status.
                    If DirectCast(VelneZa.Tasks.TaskManager.ActiveTask, VelneZa.Tasks.Research.ResearchTask).DocCmtStatus.Contains(s.Id) Then
                        allowedStatus.Add(New StatusViewModel(s))
                    End If
                Next
            End If

            If allowedStatus.Count > 0 Then
                ' Dictionary order carries no meaning, so the offered statuses are sorted
                ' ascending by Value.
                allowedStatus.Sort(Function(x, y) x.Value.CompareTo(y.Value))
                For Each s As StatusViewModel In allowedStatus
                    Status.Add(s)
                Next
            End If


        End Sub

        Public Sub LoadAddFld()
            ' A new collection is assigned here; the AddFields getter returns it, so the adds
            ' below fill it and the notification lets bindings pick up the new instance.
            _additionalFields = New ThreadsafeObservableCollection(Of AdditionalFields.ValueViewModel)

            Dim afDataList As New AdditionalFieldList
            ' GetFieldData fills afDataList with the field definitions and returns the stored
            ' values for this one document.
            Dim afData As AdditionalFieldDataList = InAdditionalField.GetFieldData({CLng(_docId)}, False, afDataList)

            Dim guiData As New Dictionary(Of Long, AdditionalFields.ValueViewModel)
            For Each afld As AdditionalField In afDataList.Values
                ' One view model per defined field; a duplicate field id makes Dictionary.Add
                ' throw, which DoUpdate's handler reports.
                guiData.Add(afld.Id, New AdditionalFields.ValueViewModel(afld.Id, afld.Name, Me))
            Next

            For Each afld As AdditionalFieldData In afData
                ' Values with no matching definition are ignored; defined fields without a value
                ' get no start value.
                If guiData.ContainsKey(afld.FldId) Then
                    guiData(afld.FldId).SetStartValue(afld.Value)
                End If
            Next

            For Each afld As AdditionalFields.ValueViewModel In guiData.Values
                AddFields.Add(afld)
            Next
            OnPropertyChanged("AddFields")

        End Sub

        Private Sub ShowFamCommentHistory()
            ' Shown modally, so this call blocks until the history window closes.
            Dim chw As New CorporateAbstractHistoryWindow(New CorporateAbstractHistoryWindowViewModel(_memId, _famId))
            chw.ShowDialog()
        End Sub

        ''' <summary>
        ''' The field id and value are ignored; the call only marks the view model as edited.
        ''' </summary>
        Public Sub ValueChanged(ByVal fldId As Long, ByVal value As String) Implements AdditionalFields.IFieldValueChanged.ValueChanged
            _isEditMode = True
            _somethingChanged = True
        End Sub

        ''' <summary>
        ''' Discards every pending edit without a server call; SelectedComment is left as it was.
        ''' </summary>
        Private Sub Cancel()
            CommentEditEnabled = False
            _isEditMode = False
            _somethingChanged = False


            For Each aiGui As AdditionalFields.ValueViewModel In AddFields
                aiGui.Reset()
            Next
            ' Backing fields are used so that the setters do not set the edit flags again.
            _selectedStatus = Nothing
            _commentText = ""
            _famComment = _startFamComment
            OnPropertiesChanged("FamComment", "SelectedStatus", "CommentText")
        End Sub

        Private Sub Save()
            ' With the edit area open, a status is required; the message returns without saving
            ' and both flags stay set.
            If CommentEditEnabled = True AndAlso SelectedStatus Is Nothing Then
                MsgBox("Please finish your comment first")
                Exit Sub
            End If
            ' Order is comment, family comment, fields. An early return inside AddComment does not
            ' stop the later saves, and the flags below are still cleared.
            AddComment()
            SaveFamComment()
            SaveAddFld()

            _isEditMode = False
            _somethingChanged = False
        End Sub

        Private Sub AddComment()
            ' With no status selected, no comment is written.
            If SelectedStatus IsNot Nothing Then
                ' In task mode, the task's DocCmtStatus maps a status id to whether a text is
                ' required. Statuses offered in this mode come from its keys, but a selected
                ' existing comment keeps its own status, which may not be among them; such a
                ' status requires no text. Both operands of And are always evaluated.
                If User.Login.StartMode = User.InavStartType.TaskProject AndAlso
                    VelneZa.Tasks.TaskManager.ActiveTask.Type = VelneZa.Tasks.BaseTask.TaskType.task AndAlso
                    DirectCast(VelneZa.Tasks.TaskManager.ActiveTask, VelneZa.Tasks.Task).DocCmtStatus.ContainsKey(SelectedStatus.Id) AndAlso
                    DirectCast(VelneZa.Tasks.TaskManager.ActiveTask, VelneZa.Tasks.Task).DocCmtStatus(SelectedStatus.Id) And String.IsNullOrEmpty(CommentText) Then
                    MsgBox("A comment is required!")
                    Return
                End If
                If SelectedComment Is Nothing Then
                    Try
                        ' The highest status is fetched after the add, so it already accounts for
                        ' the new comment.
                        Dim item As VelneZa.Evaluation.Model = VelneZa.Evaluation.Manager.AddDocCmt(_docId, _memId, SelectedStatus.Model, CommentText)
                        Dim highestStatus As VelneZa.Evaluation.Status.Model = ServerDocComment.GetHighestCommentStatusOfDocument(_docId, _memId)
                        RaiseEvent DocCmtStatChanged(_famId, _memId, _docId, item.ID, SelectedStatus.Model, highestStatus, False)
                        ' The new comment is appended locally instead of reloading the list.
                        Comments.Add(New ViewModel(item))
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                Else
                    ' In this branch the selected model objects are changed in place and the event
                    ' is raised; no Manager call is made here.
                    SelectedComment.Model.Text = CommentText
                    SelectedComment.Model.Status = SelectedStatus.Model
                    Dim highestStatus As VelneZa.Evaluation.Status.Model = ServerDocComment.GetHighestCommentStatusOfDocument(_docId, _memId)
                    RaiseEvent DocCmtStatChanged(_famId, _memId, _docId, SelectedComment.Model.ID, SelectedStatus.Model, highestStatus, False)
                End If
                ' The edit area is closed and its fields emptied, whether the comment was new or
                ' edited.
                CommentEditEnabled = False
                _selectedStatus = Nothing
                _commentText = ""
                OnPropertiesChanged("SelectedStatus", "CommentText")
            End If

        End Sub


        Private Sub SaveAddFld()
            Dim chngAddFldData As AdditionalFieldDataList = Nothing
            ' SaveChangedFields fills chngAddFldData with the changed values. After a save, each
            ' current value becomes the new start value, so a later Cancel resets fields to the
            ' saved state.
            If AdditionalFields.Save.SaveChangedFields(_docId, _memId, AddFields, chngAddFldData) Then
                For Each afGuiValue As AdditionalFields.ValueViewModel In AddFields
                    afGuiValue.SetStartValue(afGuiValue.FieldValue)
                Next

                If chngAddFldData.Count > 0 Then
                    RaiseEvent AddFldChanged(_famId, _memId, _docId, chngAddFldData)
                End If
            End If
        End Sub

        Private Sub SaveFamComment()
            Try
                ' String.Equals accepts Nothing on either side; an unchanged comment causes no
                ' upload.
                If Not String.Equals(_startFamComment, FamComment) Then
                    Dim famCmtList As New ServerFamCmtList()
                    famCmtList.SetFamMemId(_memId, _famId)
                    famCmtList.Add(_memId, FamComment)
                    famCmtList.Upload()

                    ' The baseline is moved only after the upload returns, so a failed upload
                    ' keeps the difference and the next save tries again.
                    _startFamComment = FamComment
                    RaiseEvent FamCommentChanged(_famId, _memId, FamComment)
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Each toggle writes the new value to the user options at once, so it also becomes the
        ''' default for new instances of this view model.
        ''' </summary>
        Private Sub ToggleShowProcess()
            _showProcess = Not _showProcess
            ServerUserOptions.UserOptions.ValBool("evaluation_showprocess") = _showProcess
            OnPropertiesChanged("ShowProcess", "ShowProcessVisibility")
        End Sub

        Private Sub ToggleShowTask()
            _showTask = Not _showTask
            ServerUserOptions.UserOptions.ValBool("evaluation_showtask") = _showTask
            OnPropertiesChanged("ShowTask", "ShowTaskVisibility")
        End Sub

        Private Sub ToggleShowOrganisationUnit()
            _showOrganisationUnit = Not _showOrganisationUnit
            ServerUserOptions.UserOptions.ValBool("evaluation_showorganisationunit") = _showOrganisationUnit
            OnPropertiesChanged("ShowOrganisationUnit", "ShowOrganisationUnitVisibility")
        End Sub

        ''' <summary>
        ''' Public so the host can trigger navigation directly as well as through the commands.
        ''' </summary>
        Public Sub DoMoveForeward()
            RaiseEvent MoveForeward()
        End Sub
        Public Sub DoMoveBackward()
            RaiseEvent MoveBackward()
        End Sub
#Region " Commands "
        ''' <summary>
        ''' All commands are created in the constructor; the move commands use RelayCommand2 while
        ''' the others use RelayCommand.
        ''' </summary>
        Public Property ShowHistoryCommand As RelayCommand
        Public Property SaveCommand As RelayCommand
        Public Property CancelCommand As RelayCommand
        Public Property NewCommentCommand As RelayCommand
        Public Property ToggleShowProcessCommand As RelayCommand
        Public Property ToggleShowTaskCommand As RelayCommand
        Public Property ToggleShowOrganisationUnitCommand As RelayCommand
        Public Property MoveBackwardCommand As RelayCommand2
        Public Property MoveForewardCommand As RelayCommand2

#End Region

    End Class
End Namespace
