' Presents one server task to the task list. Each read-only property reads through to the wrapped
' model on every get, and Visibility is the only state kept in the view model. Edit opens
' WindowTaskDetails seeded with this view model. On OK it pushes the fields of the dialog's
' TaskDetailsViewModel back into the model in a single Edit call. Delete hands the task's Id to
' TaskManager.
Option Explicit On
Option Strict On

Imports System.Windows
Imports VelneZa
Imports WPFCommon
Imports VelneZa.Tasks

Namespace Tasks
''' <summary>
''' Wraps a server task; every getter casts _model to VelneZa.Tasks.Task, so a base model of
''' any other type makes these getters throw InvalidCastException.
''' </summary>
Public Class TaskViewModel
    Inherits BaseTaskViewModel

    ''' <summary>
    ''' The default 0 is Visibility.Visible, so a new task starts out shown.
    ''' </summary>
    Private _visibility As Visibility

    Public Sub New(ByVal inModel As VelneZa.Tasks.Task)
        MyBase.New(inModel)
    End Sub

    Public ReadOnly Property Description() As String
        Get
            Return DirectCast(_model, VelneZa.Tasks.Task).Comment
        End Get
    End Property

    Public ReadOnly Property Type() As TaskActionType
        Get
            Return DirectCast(_model, VelneZa.Tasks.Task).TaskActionType
        End Get
    End Property

    Public ReadOnly Property UseDeadline() As Boolean
        Get
            Return DirectCast(_model, VelneZa.Tasks.Task).UseDeadline
        End Get
    End Property

    Public ReadOnly Property Deadline() As Long
        Get
            Return DirectCast(_model, VelneZa.Tasks.Task).Deadline
        End Get
    End Property

    Public ReadOnly Property UsePriority() As Boolean
        Get
            Return DirectCast(_model, VelneZa.Tasks.Task).UsePriority
        End Get
    End Property

    Public ReadOnly Property Priority() As Long
        Get
            Return DirectCast(_model, VelneZa.Tasks.Task).Priority
        End Get
    End Property

    Public ReadOnly Property TaskStatusOption() As TaskStatusOption
        Get
            Return DirectCast(_model, VelneZa.Tasks.Task).TaskStatusOption
        End Get
    End Property

    Public ReadOnly Property Users() As Dictionary(Of Long, List(Of Long))
        Get
            Return DirectCast(_model, VelneZa.Tasks.Task).Users
        End Get
    End Property

    Public ReadOnly Property Groups() As Dictionary(Of Long, List(Of Long))
        Get
            Return DirectCast(_model, VelneZa.Tasks.Task).Groups
        End Get
    End Property

    'Key is status ID, value is true/false based on on or off
    Public ReadOnly Property DocCmtStatus() As Dictionary(Of Long, Boolean)
        Get
            Return DirectCast(_model, VelneZa.Tasks.Task).DocCmtStatus
        End Get
    End Property

    Public ReadOnly Property AdvancedEvaluationId() As Long
        Get
            Return DirectCast(_model, VelneZa.Tasks.Task).AdvancedEvaluationId
        End Get
    End Property

    Public ReadOnly Property FolderIds() As List(Of Long)
        Get
            Return DirectCast(_model, VelneZa.Tasks.Task).Folders
        End Get
    End Property

    ''' <summary>
    ''' Used to show or hide the task.  Used by search and filters.
    ''' </summary>
    Public Property Visibility() As Visibility
        Get
            Return _visibility
        End Get
        Set(ByVal value As Visibility)
            _visibility = value
            OnPropertyChanged("Visibility")
        End Set
    End Property

    Public Property EditCommand() As RelayCommand = New RelayCommand(Sub() Edit())

    Public Function Delete() As Boolean
        ' Delete only returns TaskManager's result and raises no notification, so taking the row
        ' out of any list is left to the caller.
        Return TaskManager.DeleteTask(CLng(_model.Id))
    End Function

    Private Sub Edit()
        ' WindowTaskDetails passes this view model to the TaskDetailsViewModel it sets as its
        ' DataContext.
        Dim dialog As New WindowTaskDetails(Me)
        ' ShowDialog returns a nullable Boolean; only True goes on, while False or Nothing leaves
        ' the model untouched.
        If dialog.ShowDialog Then
            ' The DirectCast relies on the window's constructor having set this type as
            ' DataContext; any other type throws InvalidCastException.
            Dim pgm As TaskDetailsViewModel = DirectCast(dialog.DataContext, TaskDetailsViewModel)

            ' DeadLine arrives as text and is parsed here. An empty or non-numeric value throws
            ' FormatException before Edit runs, and nothing here catches it.
            Dim result As Boolean = DirectCast(_model, VelneZa.Tasks.Task).Edit(pgm.Name, pgm.TaskType, pgm.Description, pgm.UseDeadLine, _
                                                Long.Parse(pgm.DeadLine), pgm.SelectedUsers, pgm.SelectedGroups, _
                                                pgm.TaskStatusOption, pgm.UsePriority, pgm.Priority, pgm.SelectedStatusIds, _
                                                pgm.TaskStatusIds, pgm.SelectedAdvancedEvaluationId, pgm.SelectedFolderIds)

            If result Then
                ' Only these five names are raised, so bindings on Priority, Users, Groups and
                ' other properties keep their values until re-read. A False result raises nothing.
                OnPropertiesChanged({"Name", "Description", "Type", "UseDeadline", "Deadline"})
            End If
        End If
    End Sub
End Class
End Namespace
