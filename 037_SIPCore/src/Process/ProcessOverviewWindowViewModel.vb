Imports VelneZa.Processes
Imports WPFCommon

Namespace Process
''' <summary>
''' The processes (workflows) of the network for the process overview window: listed by name from
''' ProcessManager, created with the CreateProcessWindow (the creating user is their first
''' administrator) and deleted.
''' </summary>
Public Class ProcessOverviewWindowViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' The list is filled once, sorted by name; processes created later are appended at the end,
    ''' not sorted in.
    ''' </summary>
    Private ReadOnly _processes As New ThreadsafeObservableCollection(Of ProcessViewModel)
    Private _selectedProcess As ProcessViewModel

    Public Sub New()
        For Each p In ProcessManager.GetProcesses().Values.OrderBy(Function(m) m.Name)
            _processes.Add(New ProcessViewModel(p))
        Next
    End Sub

    Public ReadOnly Property Processes As ThreadsafeObservableCollection(Of ProcessViewModel)
        Get
            Return _processes
        End Get
    End Property

    Public Property SelectedProcess As ProcessViewModel
        Get
            Return _selectedProcess
        End Get
        Set(ByVal value As ProcessViewModel)
            _selectedProcess = value
            OnPropertyChanged("SelectedProcess")
        End Set
    End Property

    ''' <summary>
    ''' CreateProcess takes no parameter, while DeleteProcessCommand hands its command parameter to
    ''' DeleteProcess as Object.
    ''' </summary>
    Public Property CreateProcessCommand As New RelayCommand(AddressOf CreateProcess)
    Public Property DeleteProcessCommand As New RelayCommand2(AddressOf DeleteProcess)

    Private Sub CreateProcess()
        Dim vm As New CreateProcessWindowViewModel()
        vm.SelectedUserIds.Add(VelneZa.User.Login.ActiveUser.Id)
        Dim win As New CreateProcessWindow(vm)
        ' ShowDialog returns a nullable Boolean; GetValueOrDefault turns Nothing into False, so
        ' only an explicit True goes on.
        If Not win.ShowDialog.GetValueOrDefault Then Return
        Dim model = ProcessManager.CreateNewProcess(vm.Name, vm.SelectedUserIds.ToList)
        ' Nothing means the server created no process, so the list and the selection stay
        ' unchanged.
        If model Is Nothing Then
            MsgBox("Error creating process on server.")
            Return
        End If
        Dim pvm As New ProcessViewModel(model)
        _processes.Add(pvm)
        ' Setting the property rather than the field raises the notification, so the view selects
        ' the new row.
        SelectedProcess = pvm
    End Sub

    Private Sub DeleteProcess(ByVal process As Object)
        ' A parameter that is not a ProcessViewModel, such as Nothing when no row is chosen, does
        ' nothing.
        Dim pvm = TryCast(process, ProcessViewModel)
        If pvm Is Nothing Then Return
        If MsgBox(pvm.Name, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) <> MsgBoxResult.Yes Then Return
        ' Delete runs before the removal, so if it throws, the process stays in the list.
        pvm.Delete()
        _processes.Remove(pvm)
    End Sub
End Class
End Namespace
