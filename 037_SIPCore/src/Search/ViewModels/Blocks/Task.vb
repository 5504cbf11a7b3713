' Holds the process task and research task lists for a search block and fills both on a worker
' thread, except in design mode. The selected tab decides which list SelectTask and SelectStatus
' act on: index 0 means process tasks and any other index means research tasks. Setting a
' selection also raises the change notice for that task's status list, so bound status views
' follow the selection. SelectStatus only searches the status list of the currently selected task,
' so a task has to be selected first.
Imports WPFCommon
Imports SIP.Core.Tasks
Imports System.Collections.ObjectModel

Namespace Search.ViewModels.Blocks
Public Class Task
	Inherits BaseViewModel
    ''' <summary>
    ''' These collections are filled from the loader thread while the UI may already be bound to
    ''' them.
    ''' </summary>
    Private _tasks As ThreadsafeObservableCollection(Of TaskViewModel) =
        New ThreadsafeObservableCollection(Of TaskViewModel)
    Private _researchTasks As ThreadsafeObservableCollection(Of ResearchTaskViewModel) =
        New ThreadsafeObservableCollection(Of ResearchTaskViewModel)

    Private _selectedTask As TaskViewModel
    Private _selectedResearchTask As ResearchTaskViewModel
    Private _selectedTabIndex As Long

    Public Sub New()
        ' The constructor returns before loading ends, so a caller that reads Tasks or
        ' ResearchTasks right away can see partial lists.
        If Not IsInDesignMode Then LoadInformation_Async()
    End Sub

    Public ReadOnly Property Tasks As ThreadsafeObservableCollection(Of TaskViewModel)
        Get
            Return _tasks
        End Get
    End Property

    Public ReadOnly Property ResearchTasks As ThreadsafeObservableCollection(Of ResearchTaskViewModel)
        Get
            Return _researchTasks
        End Get
    End Property

    ''' <summary>
    ''' This is Nothing until a task is selected. The SelectedTask setter raises "TaskStatus", so
    ''' bindings read it again.
    ''' </summary>
    Public ReadOnly Property TaskStatus As ObservableCollection(Of TaskStatusViewModel)
        Get
            If _selectedTask IsNot Nothing Then Return _selectedTask.TaskStatus
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property ResearchTaskStatus As ObservableCollection(Of TaskStatusViewModel)
        Get
            If _selectedResearchTask IsNot Nothing Then Return _selectedResearchTask.TaskStatus
            Return Nothing
        End Get
    End Property

    Public Property SelectedTask As TaskViewModel
        Get
            Return _selectedTask
        End Get
        Set(value As TaskViewModel)
            _selectedTask = value
            ' Both names are raised because TaskStatus is derived from the selection.
            OnPropertiesChanged("SelectedTask", "TaskStatus")
        End Set
    End Property

    Public Property SelectedResearchTask As ResearchTaskViewModel
        Get
            Return _selectedResearchTask
        End Get
        Set(value As ResearchTaskViewModel)
            _selectedResearchTask = value
            OnPropertiesChanged("SelectedResearchTask", "ResearchTaskStatus")
        End Set
    End Property

    Public Property SelectedTabIndex As Long
        Get
            Return _selectedTabIndex
        End Get
        Set(value As Long)
            _selectedTabIndex = value
            OnPropertyChanged("SelectedTabIndex")
        End Set
    End Property

    ''' <summary>
    ''' Any index other than 0, such as 1 or −1, counts as the research task tab.
    ''' </summary>
    Public ReadOnly Property SearchType As TaskSearchType
        Get
            If SelectedTabIndex = 0 Then Return TaskSearchType.ProcessTask
            Return TaskSearchType.ResearchTask
        End Get
    End Property

    Public Sub LoadInformation_Async()
        ' A new Thread is a foreground thread by default, so it keeps the process alive until
        ' loading finishes.
        Dim t = New System.Threading.Thread(Sub() LoadInformation())
        t.Name = "Search.ViewModels.Blocks.Task::LoadInformation"
        t.Start()
    End Sub

    Private Sub LoadInformation()
        ' Tasks are added in the dictionary's enumeration order, without sorting.
        Dim taskList As Dictionary(Of Long, VelneZa.Tasks.Task) = VelneZa.Tasks.TaskManager.GetTaskList()
        For Each t As VelneZa.Tasks.Task In taskList.Values
            Me.Tasks.Add(New TaskViewModel(t))
        Next

        Dim resTasks As Dictionary(Of Long, VelneZa.Tasks.Research.ResearchTask) = VelneZa.Tasks.Research.ResearchTaskManager.ResearchTasks
        For Each r As VelneZa.Tasks.Research.ResearchTask In resTasks.Values
            ResearchTasks.Add(New ResearchTaskViewModel(r))
        Next
    End Sub

    ''' <summary>
    ''' The first item whose Id matches is selected. An unknown id, or one not loaded yet, leaves
    ''' the current selection unchanged.
    ''' </summary>
    Public Sub SelectTask(taskId As Long)
        If SearchType = TaskSearchType.ProcessTask Then
            If Tasks IsNot Nothing Then
                For Each taskItem As TaskViewModel In Tasks
                    If taskItem.Id = taskId Then
                        SelectedTask = taskItem
                        Return
                    End If
                Next
            End If
        Else
            If ResearchTasks IsNot Nothing Then
                For Each taskItem As ResearchTaskViewModel In ResearchTasks
                    If taskItem.Id = taskId Then
                        SelectedResearchTask = taskItem
                        Return
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' The first matching status gets UserSelected set, and other statuses are not cleared. Nothing
    ''' happens while no task of the active kind is selected.
    ''' </summary>
    Public Sub SelectStatus(statId As Long)
        If SearchType = TaskSearchType.ProcessTask Then
            If TaskStatus IsNot Nothing Then
                For Each stat In TaskStatus
                    If stat.Id = statId Then
                        stat.UserSelected = True
                        Return
                    End If
                Next
            End If
        Else
            If ResearchTaskStatus IsNot Nothing Then
                For Each stat In ResearchTaskStatus
                    If stat.Id = statId Then
                        stat.UserSelected = True
                        Return
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Task has the same value 0 as ProcessTask, so both names compare equal.
    ''' </summary>
    Public Enum TaskSearchType As Long
        ProcessTask
        ResearchTask
        Task = ProcessTask ' the name 032's SBTask uses
    End Enum
    ''' <summary>
    ''' Only ProcessTask, or its alias Task, gives tab 0; every other value gives tab 1. The setter
    ''' raises the change notice.
    ''' </summary>
    Public Sub SetTaskSearchType(newSearchType As TaskSearchType)
        If newSearchType = TaskSearchType.ProcessTask Then
            SelectedTabIndex = 0
        Else
            SelectedTabIndex = 1
        End If
    End Sub
End Class
End Namespace
