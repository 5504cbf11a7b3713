' Dashboard tile that lists every project sorted by name, with a toggle that collapses or expands
' the list and commands that open a chosen project. Refresh starts a background thread that builds
' a new collection while holding a lock on the instance. It then raises a change for Projects so
' bindings pick up the new collection object. A single expansion flag drives three derived
' visibilities, and the toggle notifies all three together.
Imports System.Threading
Imports System.Windows
Imports VelneZa.Projects
Imports WPFCommon
Imports SIP.Core

Public Class ProjectDashboardElementViewModel
    Inherits BaseDashboardElementViewModel

#Region "private Properties"
    ''' <summary>
    ''' Replaced by a new collection on each load rather than cleared, which is why the load raises
    ''' a change for Projects.
    ''' </summary>
    Private _projects As New ThreadsafeObservableCollection(Of ProjectChildViewModel)
    ''' <summary>
    ''' Starts expanded. ProjectsVisibility and ReduceProjectsVisibility follow this flag, and
    ''' ExpandProjectsVisibility is its opposite.
    ''' </summary>
    Private _isProjectsExpanded As Boolean = True
#End Region 'private Properties

#Region "Public Properties"

    Public ReadOnly Property Projects As ThreadsafeObservableCollection(Of ProjectChildViewModel)
        Get
            Return _projects
        End Get
    End Property

#Region "Visiability"
    Public ReadOnly Property ProjectsVisibility As Visibility
        Get
            If _isProjectsExpanded Then
                Return Visibility.Visible
            Else
                Return Visibility.Collapsed
            End If
        End Get
    End Property
    Public ReadOnly Property ExpandProjectsVisibility As Visibility
        Get
            If _isProjectsExpanded Then
                Return Visibility.Collapsed
            Else
                Return Visibility.Visible
            End If
        End Get
    End Property
    Public ReadOnly Property ReduceProjectsVisibility As Visibility
        Get
            If _isProjectsExpanded Then
                Return Visibility.Visible
            Else
                Return Visibility.Collapsed
            End If
        End Get
    End Property

#End Region 'Visiability

#End Region 'Public Properties

#Region "Public Delegates"
    Public Sub New()
    End Sub
#End Region 'Public Delegates

#Region "Public Commands"
    Public Property ToggleProjectsVisibilityCommand As New RelayCommand(Sub() ToggleProjectsVisibility())
    ''' <summary>
    ''' Both per-row commands receive the clicked ProjectChildViewModel as an Object and cast it.
    ''' </summary>
    Public Property EnterWithProjectCommand As New RelayCommand2(AddressOf EnterWithProject)
    Public Property ShowPatentsCommand As New RelayCommand2(AddressOf ShowPatents)
#End Region 'Public Commands

#Region "Public Methods"
    Public Overrides Sub Refresh()
        ' Returns at once; the list is filled later on a separate thread.
        LoadInformation_Async()
    End Sub
#End Region 'Public Methods

#Region "private Methods"
    Private Sub LoadInformation_Async()

        ' Each refresh gets its own thread, and the lock in LoadInformation keeps overlapping
        ' refreshes from filling the collection at the same time.
        Dim t As New Thread(Sub() LoadInformation())
        t.Name = "ProjectDashboardElementViewModel::LoadInformation_Async"
        t.Start()
    End Sub

    Private Sub LoadInformation()
        Try
            SyncLock Me
                _projects = New ThreadsafeObservableCollection(Of ProjectChildViewModel)
                Dim projectList = ProjectManager.GetProjectList()

                Dim list = New List(Of ProjectChildViewModel)

                ' When GetProjectList returns Nothing, the new collection stays empty but the
                ' change notification is still raised.
                If projectList IsNot Nothing Then

                    For Each pr As Model In projectList.Values
                        Dim prCh = New ProjectChildViewModel(pr.Id)
                        list.Add(prCh)
                    Next

                    ' Uses ProjectChildViewModel.CompareTo, which orders by upper-cased name. For
                    ' example, "beta" and "Alpha" end up as Alpha, then beta.
                    list.Sort()
                    For Each prCh In list
                        _projects.Add(prCh)
                    Next
                End If
                OnPropertiesChanged("Projects")
            End SyncLock
        Catch ex As Exception
            ' The error is reported and shown to the user. By this point the old collection may
            ' already have been replaced by the new, partly filled one.
            Common.Diagnostics.ErrorReporting.ReportError(ex, "Loadinfo")
            MessageBox.Show("Error: " & ex.Message, "", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    Private Sub ToggleProjectsVisibility()
        _isProjectsExpanded = Not _isProjectsExpanded
        OnPropertiesChanged("ProjectsVisibility", "ExpandProjectsVisibility", "ReduceProjectsVisibility")
    End Sub

    Private Sub EnterWithProject(project As Object)
        ' DirectCast requires a ProjectChildViewModel parameter. The project is looked up again by
        ' id rather than taken from the child.
        Dim projekt = ProjectManager.GetProject(DirectCast(project, ProjectChildViewModel).ProjectId)
        MeGlob.Glob1.Process.StartInav(projekt, Nothing, Nothing, VelneZa.User.InavStartType.Project)
    End Sub
    Private Sub ShowPatents(project As Object)
        ' Same steps as EnterWithProject: reloads the project and starts in project mode.
        Dim projekt = ProjectManager.GetProject(DirectCast(project, ProjectChildViewModel).ProjectId)
        MeGlob.Glob1.Process.StartInav(projekt, Nothing, Nothing, VelneZa.User.InavStartType.Project)

    End Sub
#End Region 'private Methods


End Class
