' Offers a task choice through the AvailableTasks and SelectedTask dependency properties. The
' constructor starts AvailableTasks as a new empty list. The first-entry preselect only takes
' effect if that list already holds entries at that point.
Public Partial Class SelectTaskControl
	Inherits System.Windows.Controls.UserControl
    ''' <summary>
    ''' The property is registered without metadata, so its default is Nothing until the constructor
    ''' assigns a list.
    ''' </summary>
    Public Shared AvailableTasksProperty As System.Windows.DependencyProperty = System.Windows.DependencyProperty.Register("AvailableTasks", GetType(List(Of Tasks.TaskViewModel)), GetType(SelectTaskControl))

	Public Shared SelectedTaskProperty As System.Windows.DependencyProperty = System.Windows.DependencyProperty.Register("SelectedTask", GetType(Tasks.TaskViewModel), GetType(SelectTaskControl))

    Public Sub New()
        InitializeComponent()

        Me.AvailableTasks = New List(Of Tasks.TaskViewModel)
        If Me.SelectedTask Is Nothing AndAlso Me.AvailableTasks.Count > 0 Then
            Me.SelectedTask = Me.AvailableTasks.Item(0)
        End If
    End Sub
    Public Property SelectedTask As Tasks.TaskViewModel
        Get
            Return GetValue(SelectedTaskProperty)
        End Get
        Set(value As Tasks.TaskViewModel)
            Me.SetValue(SelectedTaskProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' A List raises no change notices, so bound views see new entries only when a new list is
    ''' assigned.
    ''' </summary>
    Public Property AvailableTasks As List(Of Tasks.TaskViewModel)
        Get
            Return GetValue(AvailableTasksProperty)
        End Get
        Set(ByVal value As List(Of Tasks.TaskViewModel))
            Me.SetValue(AvailableTasksProperty, value)
        End Set
    End Property
End Class
