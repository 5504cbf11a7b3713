Imports WPFCommon
Imports System.Threading
Imports SIP.Core
Imports System.Windows
Imports System.Windows.Input

''' <summary>
''' Interaction logic for AdminDashboardControl.xaml
''' </summary>
Partial Public Class UserDashboardControl
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Reacts only when an item was added to the selection, so clearing a slice does nothing. It
    ''' passes the first added item to the view model's SelectStatus. Both casts throw if
    ''' DataContext is not a UserDashboardElementViewModel or the item is not a
    ''' TaskProjectStatusViewModel.
    ''' </summary>
    Private Sub PieSeries_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If e.AddedItems.Count > 0 Then
            DirectCast(DataContext, UserDashboardElementViewModel).SelectStatus(DirectCast(e.AddedItems(0), SIP.Core.Tasks.TaskProjectStatusViewModel))
        End If
    End Sub

    Private Sub Grid_MouseWheel(sender As Object, e As System.Windows.Input.MouseWheelEventArgs)
        ' Marking the original event handled stops the grid from consuming the wheel.
        e.Handled = True
        ' A new args object is raised from this control itself, so the wheel event bubbles on to
        ' parent elements as if the grid were not there.
        Dim eventArg As MouseWheelEventArgs = New MouseWheelEventArgs(e.MouseDevice, e.Timestamp, e.Delta)
        eventArg.RoutedEvent = UIElement.MouseWheelEvent
        Me.RaiseEvent(eventArg)
    End Sub

End Class

''' <summary>
''' Base for dashboard element view models, so callers can ask any element to reload through
''' Refresh.
''' </summary>
Public MustInherit Class BaseDashboardElementViewModel
    Inherits BaseViewModel

    Public MustOverride Sub Refresh()

End Class

Public Class AdminDashboardElementViewModel
    Inherits BaseDashboardElementViewModel

    ''' <summary>
    ''' The collection instance never changes, so bindings keep the same object and only its
    ''' contents change.
    ''' </summary>
    Private ReadOnly _processes As New ThreadsafeObservableCollection(Of SIP.Core.Process.ProcessViewModel)
    Public ReadOnly Property Processes() As ThreadsafeObservableCollection(Of SIP.Core.Process.ProcessViewModel)
        Get
            Return _processes
        End Get
    End Property

    ''' <summary>
    ''' Starts expanded; the three visibility properties below are all derived from this flag.
    ''' </summary>
    Private _isAdministrationExpanded As Boolean = True
    Public ReadOnly Property AdministrationVisibility() As Visibility
        Get
            If _isAdministrationExpanded Then Return Visibility.Visible
            Return Visibility.Collapsed
        End Get
    End Property
    Public ReadOnly Property CollapseAdministrationVisibility() As Visibility
        Get
            ' In the expanded case AdministrationVisibility is Visible, so this matches it;
            ' collapsed gives Collapsed.
            If _isAdministrationExpanded Then Return AdministrationVisibility
            Return Visibility.Collapsed
        End Get
    End Property
    Public ReadOnly Property ExpandAdministrationVisibility() As Visibility
        Get
            ' The inverse of the other two, so the expand control shows only while the section is
            ' collapsed.
            If _isAdministrationExpanded Then Return Visibility.Collapsed
            Return Visibility.Visible
        End Get
    End Property

    Public Sub New()
        ' Loading is skipped in the designer so no thread starts there.
        If Not IsInDesignMode Then
            LoadInformation_Async()
        End If
    End Sub

    Private Sub LoadInformation_Async()
        ' Runs on a separate named thread so the constructor returns at once.
        Dim myThread As New Thread(AddressOf LoadInformation)
        myThread.Name = "AdminDashboardElementViewModel::LoadInformation_Async"
        myThread.Start()
    End Sub

    Private Sub LoadInformation()

    End Sub

    Public Property ToggleAdministrationVisibilityCommand As New RelayCommand(Sub() ToggleAdministrationVisibility())
    Private Sub ToggleAdministrationVisibility()
        ' All three derived properties are announced together, so every bound element re-reads its
        ' visibility after one flip.
        _isAdministrationExpanded = Not _isAdministrationExpanded
        OnPropertiesChanged("AdministrationVisibility", "CollapseAdministrationVisibility", "ExpandAdministrationVisibility")
    End Sub

    Public Property StartAsSuperAdminCommand As New RelayCommand(Sub() StartAsSuperAdmin())
    Private Sub StartAsSuperAdmin()
        ' Starts with the SuperAdmin start type and no other arguments.
        MeGlob.Glob1.Process.StartInav(Nothing, Nothing, Nothing, VelneZa.User.InavStartType.SuperAdmin)
    End Sub

    Public Property StartWithoutProcessCommand As New RelayCommand(Sub() StartWithoutProcess())
    Private Sub StartWithoutProcess()
        MeGlob.Glob1.Process.StartInav(Nothing, Nothing, Nothing, VelneZa.User.InavStartType.Regular)
    End Sub

    ''' <summary>
    ''' RelayCommand2 hands the command parameter to SelectProcess. The parameter must be a
    ''' ProcessViewModel or the DirectCast throws.
    ''' </summary>
    Public Property SelectProcessCommand As New RelayCommand2(AddressOf SelectProcess)
    Private Sub SelectProcess(process As Object)
        Dim selectedProcess As SIP.Core.Process.ProcessViewModel = DirectCast(process, SIP.Core.Process.ProcessViewModel)
        MeGlob.Glob1.Process.StartInav(Nothing, Nothing, selectedProcess.Process, VelneZa.User.InavStartType.Process)
    End Sub

    Public Overrides Sub Refresh()
    End Sub
End Class
