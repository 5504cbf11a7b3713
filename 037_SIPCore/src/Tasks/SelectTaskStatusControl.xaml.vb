' Shows every known task status as a selectable list. The statuses are loaded on a worker thread,
' and every change to the bound list is made on the UI thread through the Dispatcher. After
' loading, statuses named in PreSelectedIds are marked selected, and the list is replaced by a
' copy ordered by Value, then Name. SelectStatusCommand toggles one status and keeps Finish and
' NotRelevant statuses from being selected together. PreSelectedIds must be set before the loader
' reaches its preselect step, because that step runs only once.
Imports System.Windows
Imports System.Collections.ObjectModel
Imports VelneZa.Tasks

Namespace Tasks
Public Partial Class SelectTaskStatusControl
	Inherits System.Windows.Controls.UserControl
#Region "Props"

    Public Shared ReadOnly StatusListProperty As DependencyProperty = DependencyProperty.Register("StatusList",
        GetType(ObservableCollection(Of TaskStatusViewModel)),
        GetType(SelectTaskStatusControl))

    ''' <summary>
    ''' A change of this value runs AdjustDeadlineEnabled for the control whose value changed.
    ''' </summary>
    Public Shared ReadOnly DeadlineEnabledProperty As DependencyProperty = DependencyProperty.Register("DeadlineEnabled",
        GetType(Boolean),
        GetType(SelectTaskStatusControl),
        New FrameworkPropertyMetadata(AddressOf AdjustDeadlineEnabled))

    Public Shared ReadOnly PreSelectedIdsProperty As DependencyProperty = DependencyProperty.Register("PreSelectedIds",
        GetType(Long()),
        GetType(SelectTaskStatusControl))

    Public Property StatusList() As ObservableCollection(Of TaskStatusViewModel)
        Get
            Return GetValue(StatusListProperty)
        End Get
        Set(value As ObservableCollection(Of TaskStatusViewModel))
            SetValue(StatusListProperty, value)
        End Set
    End Property

    Public Property DeadlineEnabled As Boolean
        Get
            Return GetValue(DeadlineEnabledProperty)
        End Get
        Set(value As Boolean)
            SetValue(DeadlineEnabledProperty, value)
        End Set
    End Property

    Public Property PreSelectedIds As Long()
        Get
            Return GetValue(PreSelectedIdsProperty)
        End Get
        Set(value As Long())
            SetValue(PreSelectedIdsProperty, value)
        End Set
    End Property

#End Region
    Private _SelectStatusCommand As WPFCommon.RelayCommand2
    Public Property SelectStatusCommand() As WPFCommon.RelayCommand2
        Get
            Return _SelectStatusCommand
        End Get
        Set(ByVal value As WPFCommon.RelayCommand2)
            _SelectStatusCommand = value
        End Set
    End Property

    Private Shared Sub AdjustDeadlineEnabled(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        ' source is the control whose property changed, and e.NewValue is converted implicitly to
        ' the Boolean parameter.
        TryCast(source, SelectTaskStatusControl).UpdateDeadlineEnabled(e.NewValue)
    End Sub

    Public Sub New()
        ' The command is created before InitializeComponent so that XAML bindings find it already
        ' set; its property raises no change notice.
        SelectStatusCommand = New WPFCommon.RelayCommand2(AddressOf SelectStatus)

        InitializeComponent()

        ' The designer skips the load, so it does not query the status manager.
        If Not System.ComponentModel.DesignerProperties.GetIsInDesignMode(Me) Then
            LoadInformation_Async()
        End If
    End Sub

    Private Sub UpdateDeadlineEnabled(ByVal value As Boolean)
    End Sub

#Region "Methods"

    Private Sub LoadInformation_Async()
        Dim t As New System.Threading.Thread(AddressOf LoadInformation)
        t.Name = "SelectTaskStatusControl::LoadInformation_Async"
        t.Start()
    End Sub

    Private Sub LoadInformation()
        Dim stats As Dictionary(Of Long, TaskStat) = TaskStatusManager.GetTaskStatus()
        If stats IsNot Nothing Then
            ' The collection is created and changed only on the UI thread, because the view bound
            ' to it expects changes there.
            Me.Dispatcher.Invoke(Sub() StatusList = New ObservableCollection(Of TaskStatusViewModel))
            For Each stat As TaskStat In stats.Values
                ' There is one blocking Invoke per status. Each lambda captures its own stat,
                ' because a For Each variable is new on every pass in Visual Basic.
                Me.Dispatcher.Invoke(Sub() StatusList.Add(New TaskStatusViewModel(stat)))
            Next
        End If

        ' If the manager returned Nothing, StatusList keeps whatever value it had, and these steps
        ' skip their work while it is Nothing.
        Me.Dispatcher.Invoke(Sub() If StatusList IsNot Nothing Then SetPreselectedIds())
        ' A new ordered collection replaces the old one and holds the same view model objects, so
        ' the Selected flags set just before carry over. For example, (2,"B"), (1,"C"), (1,"A")
        ' become (1,"A"), (1,"C"), (2,"B").
        Me.Dispatcher.Invoke(Sub() If StatusList IsNot Nothing Then StatusList = New ObservableCollection(Of TaskStatusViewModel)(From s In StatusList Order By s.Value, s.Name))
        Me.Dispatcher.Invoke(Sub() UpdateDeadlineEnabled(Me.DeadlineEnabled))
    End Sub

    ''' <summary>
    ''' Marks every status whose Id appears in PreSelectedIds. Ids with no match are ignored, and no
    ''' status is ever cleared here.
    ''' </summary>
    Private Sub SetPreselectedIds()
        If Me.PreSelectedIds IsNot Nothing Then
            For Each id As Long In Me.PreSelectedIds
                For Each stat As TaskStatusViewModel In StatusList
                    If id = stat.Id Then
                        stat.Selected = True
                    End If
                Next
            Next
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Toggles the status passed as the command parameter; DirectCast throws if it is another type.
    ''' When a Finish or NotRelevant status becomes selected, statuses of the other of those two
    ''' types are cleared, while statuses of its own type stay. For example, with a Finish status
    ''' selected, selecting a NotRelevant one clears the Finish status. Deselecting changes nothing
    ''' else.
    ''' </summary>
    Private Sub SelectStatus(ByVal status As Object)
        Dim selectedstatus As TaskStatusViewModel = DirectCast(status, TaskStatusViewModel)
        selectedstatus.Selected = Not selectedstatus.Selected

        If selectedstatus.Type = TaskStatType.Finish OrElse selectedstatus.Type = TaskStatType.NotRelevant Then
            If selectedstatus.Selected Then
                Dim statType As TaskStatType = selectedstatus.Type
                For Each stat As TaskStatusViewModel In StatusList
                    If stat.Type <> statType AndAlso (stat.Type = TaskStatType.Finish OrElse stat.Type = TaskStatType.NotRelevant) Then
                        stat.Selected = False
                    End If
                Next
            End If
        End If
    End Sub

End Class
End Namespace
