' Collects the input for a new research task: a name, an optional comment, one organisation unit,
' the task statuses the task works with and the comment statuses it may use. The constructor fills
' both status lists and the unit list from the managers, with research-type task statuses and
' research-flagged comment statuses ticked from the start. OkEnabled enables the dialog only when
' a unit is chosen, a name is given and at least one task status is ticked. The caller then reads
' Name, Comment, SelectedOrganisationUnit and the two id lists.
Option Explicit On
Option Strict On

Imports WPFCommon
Imports System.Collections.ObjectModel
Imports VelneZa.Projects
Imports VelneZa.Tasks
Imports SIP.Core.Tasks
Imports SIP.Core.Projects
Imports SIP.Core.Evaluation

Namespace Tasks

Public Class CreateResearchTaskViewModel
    Inherits BaseViewModel

    Private _name, _comment As String
    ''' <summary>
    ''' Ticks inside TaskStatus are not observed by this class, so running this command is what
    ''' makes bindings re-read OkEnabled after one changes.
    ''' </summary>
    Public Property TriggerPropertyChangedCommand As RelayCommand = New RelayCommand(Sub() OnPropertyChanged("OkEnabled"))
    Private _taskStatus As New ThreadsafeObservableCollection(Of TaskStatusViewModel)
    Private _organisationUnits As New ThreadsafeObservableCollection(Of ProjectViewModel)
    Private _selectedOrganisationUnit As ProjectViewModel
    Private _statusList As ObservableCollection(Of StatusViewModel)
    Public Sub New()
        'Lade die Status
        For Each status In TaskStatusManager.GetTaskStatus.Values
            ' Only research-type statuses are offered, and each starts ticked, so a fresh dialog
            ' already passes the status check in OkEnabled and needs only a name and a unit.
            If status.Type = TaskStatType.ResearchTask Then
                Dim model As New TaskStatusViewModel(status)
                'Standard ist research also auswählen
                model.Selected = True
                TaskStatus.Add(model)
            End If
        Next
        'Organisationseinheiten laden 
        For Each Org As Model In ProjectManager.GetProjectList.Values
            OrganisationUnits.Add(New ProjectViewModel(Org))
        Next    'laden aller Projekte
        ' The comment statuses a research task may use, those meant for research tasks ticked.
        _statusList = New ObservableCollection(Of StatusViewModel)
        For Each s In VelneZa.Evaluation.DocCmt.GetStatusList().Values
            _statusList.Add(New StatusViewModel(s) With {.IsSelected = s.ForResearchTask})
        Next
    End Sub

    Public Property Name As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
            ' Name feeds OkEnabled, so both changes are announced; clearing the name to an empty
            ' string disables OK.
            OnPropertiesChanged({"Name", "OkEnabled"})
        End Set
    End Property
    Public Property Comment As String
        Get
            Return _comment
        End Get
        Set(value As String)
            _comment = value
            OnPropertyChanged("Comment")
        End Set
    End Property
    Public ReadOnly Property TaskStatus As ThreadsafeObservableCollection(Of TaskStatusViewModel)
        Get
            Return _taskStatus
        End Get
    End Property
    Public ReadOnly Property OrganisationUnits As ThreadsafeObservableCollection(Of ProjectViewModel)
        Get
            Return _organisationUnits
        End Get
    End Property
    Public Property SelectedOrganisationUnit As ProjectViewModel
        Get
            Return _selectedOrganisationUnit
        End Get
        Set(value As ProjectViewModel)
            _selectedOrganisationUnit = value
            OnPropertiesChanged({"SelectedOrganisationUnit", "OkEnabled"})
        End Set
    End Property
    ''' <summary>
    ''' Checks the unit, then the name, then the ticked statuses. Example: a unit is chosen and the
    ''' name is "A", but every status is unticked, which gives False; ticking one status gives True.
    ''' </summary>
    Public ReadOnly Property OkEnabled As Boolean
        Get
            'Braucht eine Einheit
            If SelectedOrganisationUnit Is Nothing Then
                Return False
            End If
            'Braucht einen Namen
            If String.IsNullOrEmpty(Name) Then
                Return False
            End If
            'Braucht einen Status der eingreift
            Dim atLeasOneStatus As Boolean = False
            For Each status As TaskStatusViewModel In TaskStatus
                If status.Selected Then
                    atLeasOneStatus = True
                    Exit For
                End If
            Next
            Return atLeasOneStatus
        End Get
    End Property
    ''' <summary>
    ''' Ids of the ticked task statuses, in TaskStatus order; the list is empty when none is ticked,
    ''' a case OkEnabled rules out before OK.
    ''' </summary>
    Public ReadOnly Property SelectedTaskStatusIds As List(Of Long)
        Get
            Dim result As New List(Of Long)
            For Each status As TaskStatusViewModel In TaskStatus
                If status.Selected Then
                    result.Add(status.Id)
                End If
            Next
            Return result
        End Get
    End Property
    ''' <summary>
    ''' Ids of the ticked comment statuses, read from whatever list StatusList currently holds, so
    ''' replacing that list changes the result.
    ''' </summary>
    Public ReadOnly Property SelectedStatusIds As List(Of Long)
        Get
            Dim result As New List(Of Long)
            For Each stat As StatusViewModel In StatusList
                If stat.IsSelected Then
                    result.Add(stat.Id)
                End If
            Next
            Return result
        End Get
    End Property
    Public Property StatusList As ObservableCollection(Of StatusViewModel)
        Get
            Return _statusList
        End Get
        Set(value As ObservableCollection(Of StatusViewModel))
            _statusList = value
            OnPropertyChanged("StatusList")
        End Set
    End Property

End Class



End Namespace
