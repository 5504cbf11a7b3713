' Code-behind for the task details wizard window. Both constructors load the markup, set the
' window icon and make a TaskDetailsViewModel the DataContext, built either from Nothing or from
' an existing task. The five navigation commands set Wizard.CurrentPage directly.
' Wizard_PageChanged then re-announces the five font weight properties, so the label of the
' current page turns bold. The window implements INotifyPropertyChanged itself because those
' properties live on the window, not on the view model.
Option Explicit On
Option Strict On

Imports System.Windows
Imports SIP.Core.Tasks
Imports WPFCommon

Namespace Tasks
Public Class WindowTaskDetails
    Implements System.ComponentModel.INotifyPropertyChanged

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

#Region "Commands"
    ''' <summary>
    ''' The lambdas capture Me and read Wizard only when executed, so these initializers can run
    ''' before InitializeComponent has created the Wizard element.
    ''' </summary>
    Public Property MoveToGeneralPageCommand() As RelayCommand = New RelayCommand(Sub() Me.Wizard.CurrentPage = Me.GeneralPage)
    Public Property MoveToTasksPageCommand() As RelayCommand = New RelayCommand(Sub() Me.Wizard.CurrentPage = Me.TasksPage)
    Public Property MoveToProjectPageCommand() As RelayCommand = New RelayCommand(Sub() Me.Wizard.CurrentPage = Me.ProjectPage)
    Public Property MoveToUserGroupPageCommand() As RelayCommand = New RelayCommand(Sub() Me.Wizard.CurrentPage = Me.UserGroupPage)
    Public Property MoveToTaskDetailPageCommand() As RelayCommand = New RelayCommand(Sub() Me.Wizard.CurrentPage = Me.TaskDetailPage)
#End Region

    Public Sub New()
        InitializeComponent()
        ' Set the Icon
        Me.Icon = WPFCommon.ImageConverter.ConvertImgToImageSource(My.Resources.report)

        ' There is no task to start from, so the view model receives Nothing.
        Me.DataContext = New TaskDetailsViewModel(Nothing)
    End Sub

    Public Sub New(ByVal task As TaskViewModel)
        InitializeComponent()
        ' Set the Icon
        Me.Icon = WPFCommon.ImageConverter.ConvertImgToImageSource(My.Resources.report)

        Me.DataContext = New TaskDetailsViewModel(task)
    End Sub

    Public ReadOnly Property GeneralFontWeight() As FontWeight
        Get
            ' Is compares references, so only the getter for the page currently shown returns
            ' Bold.
            If Wizard.CurrentPage Is GeneralPage Then
                Return FontWeights.Bold
            Else
                Return FontWeights.Normal
            End If
        End Get
    End Property

    Public ReadOnly Property TasksFontWeight() As FontWeight
        Get
            If Wizard.CurrentPage Is TasksPage Then
                Return FontWeights.Bold
            Else
                Return FontWeights.Normal
            End If
        End Get
    End Property

    Public ReadOnly Property ProjectFontWeight() As FontWeight
        Get
            If Wizard.CurrentPage Is ProjectPage Then
                Return FontWeights.Bold
            Else
                Return FontWeights.Normal
            End If
        End Get
    End Property

    Public ReadOnly Property UserGroupFontWeight() As FontWeight
        Get
            If Wizard.CurrentPage Is UserGroupPage Then
                Return FontWeights.Bold
            Else
                Return FontWeights.Normal
            End If
        End Get
    End Property

    Public ReadOnly Property TaskDetailFontWeight() As FontWeight
        Get
            If Wizard.CurrentPage Is TaskDetailPage Then
                Return FontWeights.Bold
            Else
                Return FontWeights.Normal
            End If
        End Get
    End Property

    ''' <summary>
    ''' There is no Handles clause, so this runs only when the markup attaches it to the wizard's
    ''' page change; without that, the font weights never refresh.
    ''' </summary>
    Private Sub Wizard_PageChanged(ByVal sender As Object, ByVal e As RoutedEventArgs)
        OnPropertiesChanged({"GeneralFontWeight", "TasksFontWeight", "ProjectFontWeight", "UserGroupFontWeight", "TaskDetailFontWeight"})
    End Sub

    Private Sub OnPropertiesChanged(ByVal properties() As String)
        For Each prop In properties
            ' One event is raised per name; with no listeners, RaiseEvent does nothing.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(prop))
        Next
    End Sub
End Class
End Namespace
