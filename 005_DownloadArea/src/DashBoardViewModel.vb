' Holds the dashboard's list of element view models and three user options that decide whether the
' task, research task and organisation unit elements appear in it. Each Show property setter
' stores its value in the server user options, uploads them and raises the change. It then either
' adds a newly refreshed element of the matching type or removes the first one found. The
' constructor sets the three flags from the stored options, defaulting to True when a key is
' absent, so building the model also fills Elements; it can also open a stored default research
' task.
Imports System.ComponentModel
Imports VelneZa
Imports WPFCommon

Public Class DashBoardViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' Elements are added and removed only through the Show setters; the collection instance is
    ''' never replaced, so bindings to Elements stay valid.
    ''' </summary>
    Private _elements As New ThreadsafeObservableCollection(Of BaseDashboardElementViewModel)
    Private _showTasks As Boolean
    Private _showResearchTasks As Boolean
    Private _showOrganisationUnits As Boolean

    ''' <summary>
    ''' Skipped in the designer so that no server options are read or uploaded there.
    ''' </summary>
    Public Sub New()
        If Not IsInDesignMode Then
            Dim lUserOptions As ServerUserOptions = ServerUserOptions.UserOptions

            'If a default research task exists, open this task
            Dim lDefaultResTaskId As Long = lUserOptions.ValNum("defaultResearchTaskId")
            ' Assigning through the properties rather than the fields runs the setters, which
            ' upload the option again and add the element, so this order fixes the element order:
            ' tasks, research tasks, organisation units.
            If lUserOptions.ContainsKey("dashboard_showtasks") Then ShowTasks = lUserOptions.ValBool("dashboard_showtasks") Else ShowTasks = True
            If lUserOptions.ContainsKey("dashboard_showresearchtasks") Then ShowResearchTasks = lUserOptions.ValBool("dashboard_showresearchtasks") Else ShowResearchTasks = True
            If lUserOptions.ContainsKey("dashboard_showorganisationunits") Then ShowOrganisationUnits = lUserOptions.ValBool("dashboard_showorganisationunits") Else ShowOrganisationUnits = True
            If lDefaultResTaskId > 0 Then
                Dim lResTask As VelneZa.Tasks.Research.ResearchTask = VelneZa.Tasks.Research.ResearchTaskManager.GetResearchTask(lDefaultResTaskId)
                If lResTask IsNot Nothing Then
                    ' The project comes from the task's own ProjectId, so inav opens in the
                    ' workspace the task belongs to.
                    MeGlob.Glob1.Process.StartInav(VelneZa.Projects.ProjectManager.GetProject(lResTask.ProjectId), lResTask, Nothing, VelneZa.User.InavStartType.ResearchTask)
                Else
                    ' A stored id whose task can no longer be loaded is reset to 0 and uploaded,
                    ' so the lookup is not repeated on the next start.
                    lUserOptions.ValNum("defaultResearchTaskId") = 0
                    lUserOptions.Upload()
                End If
            End If
        End If
    End Sub

#Region "UserDashboardElementViewModel"

#Region "Properties"

    Public ReadOnly Property Elements() As ThreadsafeObservableCollection(Of BaseDashboardElementViewModel)
        Get
            Return _elements
        End Get
    End Property
    ''' <summary>
    ''' shows user information on dashboard
    ''' </summary>
    Public Property ShowTasks() As Boolean
        Get
            Return _showTasks
        End Get
        Set(value As Boolean)
            _showTasks = value
            ServerUserOptions.UserOptions.ValBool("dashboard_showtasks") = value
            ServerUserOptions.UserOptions.Upload()
            OnPropertyChanged("ShowTasks")
            ' True adds a new element and starts its Refresh only after it is in the collection;
            ' False removes the first UserDashboardElementViewModel found.
            If _showTasks Then
                Dim lTasksViewModel As UserDashboardElementViewModel = New UserDashboardElementViewModel
                Elements.Add(lTasksViewModel)
                lTasksViewModel.Refresh()
            Else
                Dim lTasksViewModel As UserDashboardElementViewModel = Nothing
                For Each lElm As Object In Elements
                    If TypeOf (lElm) Is UserDashboardElementViewModel Then
                        lTasksViewModel = CType(lElm, UserDashboardElementViewModel)
                        Exit For
                    End If
                Next
                ' Only the first match is removed; if none is found the variable stays Nothing.
                Elements.Remove(lTasksViewModel)
            End If
        End Set
    End Property

    ''' <summary>
    ''' shows research task information on dashboard
    ''' </summary>
    Public Property ShowResearchTasks() As Boolean
        Get
            Return _showResearchTasks
        End Get
        Set(value As Boolean)
            _showResearchTasks = value
            ServerUserOptions.UserOptions.ValBool("dashboard_showresearchtasks") = value
            ServerUserOptions.UserOptions.Upload()
            OnPropertyChanged("ShowResearchTasks")
            If _showResearchTasks Then
                Dim lResearchTaskViewModel As ResearchTaskDashboardElementViewModel = New ResearchTaskDashboardElementViewModel
                Elements.Add(lResearchTaskViewModel)
                lResearchTaskViewModel.Refresh()
            Else
                Dim lResearchTaskViewModel As ResearchTaskDashboardElementViewModel = Nothing
                For Each lElm As Object In Elements
                    If TypeOf (lElm) Is ResearchTaskDashboardElementViewModel Then
                        lResearchTaskViewModel = CType(lElm, ResearchTaskDashboardElementViewModel)
                        Exit For
                    End If
                Next
                Elements.Remove(lResearchTaskViewModel)

            End If
        End Set
    End Property

    ''' <summary>
    ''' shows organisation units information on dashboard
    ''' </summary>
    Public Property ShowOrganisationUnits() As Boolean
        Get
            Return _showOrganisationUnits
        End Get
        Set(value As Boolean)
            _showOrganisationUnits = value
            ServerUserOptions.UserOptions.ValBool("dashboard_showorganisationunits") = value
            ServerUserOptions.UserOptions.Upload()
            OnPropertyChanged("ShowOrganisationUnits")
            ' Same add-or-remove pattern; the organisation units element is a
            ' ProjectDashboardElementViewModel.
            If _showOrganisationUnits Then
                Dim lOrganisationUnitsViewModel As ProjectDashboardElementViewModel = New ProjectDashboardElementViewModel
                Elements.Add(lOrganisationUnitsViewModel)
                lOrganisationUnitsViewModel.Refresh()
            Else
                Dim lOrganisationUnitsViewModel As ProjectDashboardElementViewModel = Nothing
                For Each lElm As Object In Elements
                    If TypeOf (lElm) Is ProjectDashboardElementViewModel Then
                        lOrganisationUnitsViewModel = CType(lElm, ProjectDashboardElementViewModel)
                        Exit For
                    End If
                Next
                Elements.Remove(lOrganisationUnitsViewModel)
            End If
        End Set
    End Property

#End Region

#Region "Methods"
    ''' <summary>
    ''' Delegates to each element's Refresh; UserDashboardElementViewModel reloads on a background
    ''' thread, so this can return before its data arrives.
    ''' </summary>
    Public Sub Refresh()
        For Each lElement As BaseDashboardElementViewModel In Elements
            lElement.Refresh()
        Next
    End Sub
#End Region

#End Region

End Class
