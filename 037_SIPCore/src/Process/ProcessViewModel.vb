' Presents one process model to WPF bindings. The constructor copies the model's tasks into a
' sorted list of TaskViewModels and seeds four named statuses. Commands then add, delete and edit
' tasks or the process, keeping the server-side task, the model's task collection and the bound
' Tasks list in step. Choosing SelectedStatus rebuilds AdminDashTasks, whose entries create nested
' workspace and user entries; each level splits its parent's count, and the top-level counts come
' from a random generator. Visibility properties are derived from the expansion flags and are
' raised together whenever a flag changes.
Imports System.Collections.ObjectModel
Imports VelneZa.Processes
Imports VelneZa.Tasks
Imports SIP.Core.Tasks
Imports SIP.Core.My
Imports WPFCommon
Imports System.Windows

Namespace Process
    Public Class ProcessViewModel
        Inherits BaseViewModel

        Private _model As Model
        ''' <summary>
        ''' Filled from the model in the constructor; within this class only AddNewTask and
        ''' DeleteTask change it afterwards, so tasks added to the model by other means do not
        ''' appear here.
        ''' </summary>
        Private _tasks As ThreadsafeObservableCollection(Of TaskViewModel)
        Private _isExpanded As Boolean
        ''' <summary>
        ''' Not set in the constructor, so it starts as Visibility's default value, Visible, until
        ''' the setter is used.
        ''' </summary>
        Private _visibility As Visibility

        Private _status As ThreadsafeObservableCollection(Of ProcessStatusViewModel)
        Private _selectedStatus As ProcessStatusViewModel

        Private _adminDashTasks As ThreadsafeObservableCollection(Of ProcessTaskStatusViewModel)

        Public Sub New(ByVal inModel As Model)
            _model = inModel
            _tasks = New ThreadsafeObservableCollection(Of TaskViewModel)
            _isExpanded = False
            _status = New ThreadsafeObservableCollection(Of ProcessStatusViewModel)
            _selectedStatus = Nothing
            _adminDashTasks = New ThreadsafeObservableCollection(Of ProcessTaskStatusViewModel)

            ' The model's task values are copied into a list and sorted with Task's default
            ' comparison before wrapping, so the display order follows that comparison rather than
            ' the collection's own order.
            Dim tasklist As New List(Of Task)
            For Each tsk As Task In _model.Tasks.Values
                tasklist.Add(tsk)
            Next
            tasklist.Sort()
            For Each tsk As Task In tasklist
                _tasks.Add(New TaskViewModel(tsk))
            Next

            ' Each status gets an even random count in its constructor, which BuildAdminDash later
            ' halves.
            Status.Add(New ProcessStatusViewModel("Finished"))
            Status.Add(New ProcessStatusViewModel("Open"))
            Status.Add(New ProcessStatusViewModel("Pending"))
            Status.Add(New ProcessStatusViewModel("Deadline escalated"))
        End Sub

        Public ReadOnly Property AdminDashTasks As ThreadsafeObservableCollection(Of ProcessTaskStatusViewModel)
            Get
                Return _adminDashTasks
            End Get
        End Property

        Public ReadOnly Property Status As ThreadsafeObservableCollection(Of ProcessStatusViewModel)
            Get
                Return _status
            End Get
        End Property

        ''' <summary>
        ''' Drives the status detail panel: collapsed while no status is selected, visible
        ''' otherwise.
        ''' </summary>
        Public ReadOnly Property SpecificStatusVisibility As Visibility
            Get
                If _selectedStatus Is Nothing Then
                    Return Visibility.Collapsed
                Else
                    Return Visibility.Visible
                End If
            End Get
        End Property

        Public ReadOnly Property AdminUserIds As List(Of Long)
            Get
                Return _model.AdminUserIds
            End Get
        End Property

        Public Property SelectedStatus As ProcessStatusViewModel
            Get
                Return _selectedStatus
            End Get
            Set(ByVal value As ProcessStatusViewModel)
                ' The list is rebuilt before the change notifications, so bindings reacting to
                ' them already see the new AdminDashTasks. Setting Nothing skips the rebuild and
                ' leaves the old entries in place, but hides them through
                ' SpecificStatusVisibility.
                _selectedStatus = value
                BuildAdminDash()
                OnPropertiesChanged("SelectedStatus", "SpecificStatusVisibility")
            End Set
        End Property

        Public ReadOnly Property Name As String
            Get
                Return _model.Name
            End Get
        End Property

        Public ReadOnly Property Process As Model
            Get
                Return _model
            End Get
        End Property

        Public ReadOnly Property Tasks As ThreadsafeObservableCollection(Of TaskViewModel)
            Get
                Return _tasks
            End Get
        End Property

        Public Property IsExpanded As Boolean
            Get
                Return _isExpanded
            End Get
            Set(ByVal inValue As Boolean)
                _isExpanded = inValue
                ' The three visibility properties are computed from _isExpanded, so they are
                ' raised here together with it.
                OnPropertiesChanged("IsExpanded", "TasksVisibility", "ExpandVisibility", "CollapseVisibility")
            End Set
        End Property

        Public Property Visibility As Visibility
            Get
                Return _visibility
            End Get
            Set(ByVal inValue As Visibility)
                _visibility = inValue
                OnPropertyChanged("Visibility")
            End Set
        End Property

        Public ReadOnly Property TasksVisibility As Visibility
            Get
                If _isExpanded Then
                    Return Visibility.Visible
                Else
                    Return Visibility.Collapsed
                End If
            End Get
        End Property

        Public ReadOnly Property ExpandVisibility As Visibility
            Get
                ' When not expanded, the getter ends without a Return, so it yields Visibility's
                ' default, Visible; the expand control is therefore shown only while collapsed.
                If _isExpanded Then
                    Return Visibility.Collapsed
                End If
            End Get
        End Property

        Public ReadOnly Property CollapseVisibility As Visibility
            Get
                ' Gives the same result as TasksVisibility, so the collapse control shows only
                ' while the tasks are shown.
                If _isExpanded Then
                    Return Visibility.Visible
                Else
                    Return Visibility.Collapsed
                End If
            End Get
        End Property

#Region "Commands"

        Public Property ToggleTasksVisibilityCommand As New RelayCommand(AddressOf ToggleTasksVisibility)

        Private Sub ToggleTasksVisibility()
            ' Goes through the property rather than the field so that the visibility notifications
            ' are raised.
            IsExpanded = Not IsExpanded
        End Sub

        Public Property DeleteTaskCommand As New RelayCommand2(AddressOf DeleteTask)

        Private Sub DeleteTask(value As Object)
            ' The command parameter is converted implicitly. A parameter of Nothing leaves t as
            ' Nothing and the method does nothing, while a parameter of another type makes the
            ' conversion throw.
            Dim t As TaskViewModel = value
            Dim inputMessage As String = LngSelect.My.Resources.strings.task_confirmdelete
            If t IsNot Nothing Then
                ' The localized confirmation text carries a %TASKNAME% placeholder, which is
                ' replaced by the task's name.
                inputMessage = inputMessage.Replace("%TASKNAME%", t.Name)
                If MessageBox.Show(inputMessage, "", MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
                    ' The task is deleted first, and only once the server has deleted it is it
                    ' removed from the visible list and from the model's dictionary.
                    If Not t.Delete() Then Return
                    'if task was selected in gui then delete from gui
                    If Tasks.Contains(t) Then
                        Tasks.Remove(t)
                    End If
                    ' Removal from the model uses the task's Id as the key and is guarded by
                    ' ContainsKey.
                    If _model.Tasks.ContainsKey(t.Id) Then
                        _model.Tasks.Remove(t.Id)
                    End If
                End If
            End If
        End Sub

        Public Property AddNewTaskCommand As New RelayCommand(AddressOf AddNewTask)

        Private Sub AddNewTask()
            ' InputBox returns an empty string when the user cancels, so a cancelled or blank
            ' entry creates nothing.
            Dim taskname As String = InputBox(LngSelect.My.Resources.strings.pleaseEnterName, LngSelect.My.Resources.strings.createNewTask)
            If Not String.IsNullOrEmpty(taskname) Then
                ' The task is created on the server first; only a non-Nothing result is added to
                ' the model, keyed by its Id, and to the bound list.
                Dim t As VelneZa.Tasks.Task = TaskManager.AddNewTask(_model.Id, taskname)
                If t IsNot Nothing Then
                    _model.Tasks.Add(t.Id, t)
                    Dim tvm As TaskViewModel = New TaskViewModel(t)
                    Tasks.Add(tvm)
                    ' The new task is already in both collections before the details dialog opens,
                    ' so cancelling the dialog keeps a task that has only its name.
                    Dim details As New WindowTaskDetails(tvm)
                    ' ShowDialog returns a nullable Boolean; only True leads to the edit, while
                    ' False or Nothing skip it.
                    If details.ShowDialog Then
                        Dim vm As TaskDetailsViewModel = details.DataContext
                        ' The dialog's values are sent in a single Edit call, and DeadLine goes
                        ' through Long.Parse, which throws when the value does not hold a whole
                        ' number.
                        If t.Edit(vm.Name, vm.TaskType, vm.Description, vm.UseDeadLine, Long.Parse(vm.DeadLine), vm.SelectedUsers, vm.SelectedGroups, vm.TaskStatusOption, vm.UsePriority, vm.Priority, vm.SelectedStatusIds, vm.TaskStatusIds, vm.SelectedAdvancedEvaluationId, vm.SelectedFolderIds) Then
                            OnPropertiesChanged("Name", "Description", "Type", "UseDeadline", "Deadline")
                        End If
                    End If
                Else
                    MsgBox("Error creating task on server.")
                End If
            End If
        End Sub

        ''' <summary>
        ''' Clearing the selection through the property hides the status detail panel;
        ''' AdminDashTasks keeps its old entries because BuildAdminDash skips Nothing.
        ''' </summary>
        Public Property CloseExpandedViewCommand As New RelayCommand(Sub()
                                                                         SelectedStatus = Nothing
                                                                     End Sub)

        ''' <summary>
        ''' Replaces the dashboard with two generated task entries, each given half of the selected
        ''' status's count. Because status counts are even, the halving is exact: a count of 14
        ''' gives two entries of 7.
        ''' </summary>
        Private Sub BuildAdminDash()
            If SelectedStatus IsNot Nothing Then
                AdminDashTasks.Clear()
                AdminDashTasks.Add(New ProcessTaskStatusViewModel("Task 1", SelectedStatus.Count / 2))
                AdminDashTasks.Add(New ProcessTaskStatusViewModel("Task 2", SelectedStatus.Count / 2))
            End If
        End Sub

        Public Property EditCommand As New RelayCommand(AddressOf Edit)

        Private Sub Edit()
            ' The dialog's view model is built from this process view model, and the model is
            ' changed only if the dialog returns True.
            Dim vm As New CreateProcessWindowViewModel(Me)
            Dim win As New CreateProcessWindow(vm)
            If win.ShowDialog Then
                ' The selected ids are copied into a fresh list, so the model is handed a list
                ' separate from the dialog's collection.
                Dim selectedUserIds As New List(Of Long)
                For Each id As Long In vm.SelectedUserIds
                    selectedUserIds.Add(id)
                Next
                _model.Edit(vm.Name, selectedUserIds)
            End If
        End Sub
#End Region

        Public Sub Delete()
            ' Only the model is told to delete; no collection in this view model is changed.
            _model.Delete()
        End Sub

        ' This class is used to represent the states a Process can be in and how many process there are in that state in order to display them in the Admin Dash.
        Public Class ProcessStatusViewModel
            ''' <summary>
            ''' A single generator is shared by every status instance and is created on the first
            ''' construction, instead of one generator per instance.
            ''' </summary>
            Private Shared rnd As Random

            Public Property Name As String
            Public Property Count As Long

            Public Sub New(ByVal inName As String)
                If rnd Is Nothing Then
                    rnd = New Random
                End If
                Name = inName
                ' NextDouble lies in [0, 1), so the product is below 25, and Convert.ToInt64
                ' rounds it to the nearest whole number, ties to even, giving 0 to 25. Zero then
                ' becomes 1 and odd values gain 1, so every count is even and between 2 and 26.
                ' For example, 0.125 * 25 = 3.125 rounds to 3 and becomes 4, and a draw whose
                ' product is under 0.5 rounds to 0, becomes 1, then 2.
                Count = Convert.ToInt64(rnd.NextDouble * 25)
                If Count <= 0 Then
                    Count = 1
                End If
                If Count Mod 2 <> 0 Then
                    Count += 1
                End If
            End Sub

        End Class

        ' This class is used to present the Tasks in a specific state and all the tasks with how many processes are in that state. This is done to display the Status and their Count in the AdminDash
        Public Class ProcessTaskStatusViewModel
            Inherits BaseViewModel
            Public Property Name As String
            Public Property Count As Long
            Public Property Workspaces As ObservableCollection(Of ProcessWorkspakceStatusViewModel)

            Public Sub New(ByVal inName As String, ByVal inCount As Long)
                Name = inName
                ' Count / 2 is a floating division and is converted back to Long when passed,
                ' rounding halves to even: a count of 7 gives 3.5, so each workspace gets 4 and
                ' the two together hold 8.
                Count = inCount
                Workspaces = New ObservableCollection(Of ProcessWorkspakceStatusViewModel)
                Workspaces.Add(New ProcessWorkspakceStatusViewModel("Workspace 1", Count / 2))
                Workspaces.Add(New ProcessWorkspakceStatusViewModel("Workspace 2", Count / 2))
                ' Starts expanded, so the nested workspaces show first.
                _isVisibile = True
            End Sub

            Private _isVisibile As Boolean

            Public ReadOnly Property ProjectVisibility As Visibility
                Get
                    If _isVisibile Then
                        Return Visibility.Visible
                    Else
                        Return Visibility.Collapsed
                    End If
                End Get
            End Property

            Public ReadOnly Property CollapseProjectVisibility As Visibility
                Get
                    ' Gives the same result as ProjectVisibility, while ExpandProjectVisibility is
                    ' its inverse, so exactly one of the collapse and expand controls shows at a
                    ' time.
                    If _isVisibile Then
                        Return Visibility.Visible
                    Else
                        Return Visibility.Collapsed
                    End If
                End Get
            End Property

            Public ReadOnly Property ExpandProjectVisibility As Visibility
                Get
                    If _isVisibile Then
                        Return Visibility.Collapsed
                    Else
                        Return Visibility.Visible
                    End If
                End Get
            End Property

            Public Property ToggleProjectVisibilityCommand As New RelayCommand(AddressOf ToogleProjectVisibility)

            Private Sub ToogleProjectVisibility()
                ' All three visibility properties derive from this flag, so they are raised
                ' together.
                _isVisibile = Not _isVisibile
                OnPropertiesChanged("ProjectVisibility", "CollapseProjectVisibility", "ExpandProjectVisibility")
            End Sub

        End Class

        ' This class is used to represent the states of the processes in a Workspace.
        Public Class ProcessWorkspakceStatusViewModel
            Inherits BaseViewModel
            Public Property Name As String
            Public Property Count As Long
            Public Property User As ObservableCollection(Of ProcessUser)

            Public Sub New(ByVal inName As String, ByVal inCount As Long)
                Name = inName
                Count = inCount
                User = New ObservableCollection(Of ProcessUser)
                ' Each of the three users gets Count / 3 rounded to Long, so their sum need not
                ' equal Count: a count of 4 gives 1.33 each, rounded to 1, totalling 3.
                User.Add(New ProcessUser("j.doe", "j.doe@company.example", Count / 3))
                User.Add(New ProcessUser("m.miller", "m.miller@company.example", Count / 3))
                User.Add(New ProcessUser("k.brown", "k.brown@company.example", Count / 3))
                _isVisibile = True
            End Sub

            Private _isVisibile As Boolean

            Public ReadOnly Property UserVisibility As Visibility
                Get
                    If _isVisibile Then
                        Return Visibility.Visible
                    Else
                        Return Visibility.Collapsed
                    End If
                End Get
            End Property

            Public ReadOnly Property CollapseUserVisibility As Visibility
                Get
                    If _isVisibile Then
                        Return Visibility.Visible
                    Else
                        Return Visibility.Collapsed
                    End If
                End Get
            End Property

            Public ReadOnly Property ExpandUserVisibility As Visibility
                Get
                    If _isVisibile Then
                        Return Visibility.Collapsed
                    Else
                        Return Visibility.Visible
                    End If
                End Get
            End Property

            Public Property ToggleUserVisibilityCommand As New RelayCommand(AddressOf ToogleUserVisibility)

            Private Sub ToogleUserVisibility()
                ' Follows the same pattern as the project toggle one level up: the flag flips and
                ' all three user visibility properties are raised.
                _isVisibile = Not _isVisibile
                OnPropertiesChanged("UserVisibility", "CollapseUserVisibility", "ExpandUserVisibility")
            End Sub

        End Class

        ' Temporaly dummyclass for mockdategeneration
        Public Class ProcessUser
            Public Property Name As String
            Public Property Email As String
            Public Property Count As Long

            ''' <summary>
            ''' A plain holder; the values are stored exactly as passed.
            ''' </summary>
            Public Sub New(ByVal inName As String, ByVal inEmail As String, ByVal inCount As Long)
                Name = inName
                Email = inEmail
                Count = inCount
            End Sub

        End Class

    End Class
End Namespace
