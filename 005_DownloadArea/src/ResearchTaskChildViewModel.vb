' Represents one research task inside its project for a dashboard list, with the task and project
' names and a collection of per-status view models. Task and project are loaded once in the
' constructor from their ids, and the other properties read from them. Callers fill Status, may
' reorder it with SortStatus, and sort lists of these items by name through CompareTo.
Imports System.ComponentModel
Imports VelneZa
Imports VelneZa.Tasks.Research
Imports WPFCommon
Imports System.Collections.ObjectModel
Imports SIP.Core
Imports System.Windows

Public Class ResearchTaskChildViewModel
    Inherits BaseViewModel
    Implements IComparable

#Region "Fields"
    Private _researchTask As ResearchTask
    Private _project As Projects.Model
    Private _status As ObservableCollection(Of ResearchTaskStatusViewModel)
    Private _isDefault As Boolean = False
#End Region

#Region "Constructor"
    Public Sub New(inResTaskId As Long, inProjectId As Long)
        ' Every read-only property dereferences these two lookups, so both ids must resolve to
        ' existing objects.
        _researchTask = ResearchTaskManager.GetResearchTask(inResTaskId)
        _project = Projects.ProjectManager.GetProject(inProjectId)
        _status = New ObservableCollection(Of ResearchTaskStatusViewModel)
    End Sub
#End Region

#Region "Properties"
    Public ReadOnly Property ResTaskId() As Long
        Get
            Return _researchTask.Id
        End Get
    End Property

    Public ReadOnly Property ProjectId() As Long
        Get
            Return _project.Id
        End Get
    End Property

    Public ReadOnly Property TaskName As String
        Get
            Return _researchTask.Name
        End Get
    End Property

    Public ReadOnly Property Archive As Boolean
        Get
            Return _researchTask.Archive
        End Get
    End Property

    Public ReadOnly Property WorkSpaceName As String
        Get
            Return _project.Name
        End Get
    End Property

    Public ReadOnly Property Status() As ObservableCollection(Of ResearchTaskStatusViewModel)
        Get
            Return _status
        End Get
    End Property

    Public ReadOnly Property IsDefault() As Boolean
        Get
            Return _isDefault
        End Get
    End Property

    ''' <summary>
    ''' Visible as soon as any status has a Count above 0; an empty Status, or one with only zero
    ''' counts, collapses the status area.
    ''' </summary>
    Public ReadOnly Property StatusVisibility() As Visibility
        Get
            Dim lSomethingToDisplay As Boolean = False

            For Each lStat As ResearchTaskStatusViewModel In Status
                If lStat.Count > 0 Then
                    lSomethingToDisplay = True
                    Exit For
                End If
            Next

            If lSomethingToDisplay Then
                Return Visibility.Visible
            Else
                Return Visibility.Collapsed
            End If
        End Get
    End Property
#End Region

    Public Sub SetIsDefault(ByVal inIsDefault As Boolean)
        _isDefault = inIsDefault
        OnPropertyChanged("IsDefault")
    End Sub

    Public Sub SortStatus()
        ' Builds a new collection ordered by StatusValue instead of reordering in place, so views
        ' bound to the old instance see the new order only after the Status change notification.
        _status = New ObservableCollection(Of ResearchTaskStatusViewModel)(From s In _status Order By s.StatusValue)
        OnPropertyChanged("Status")
    End Sub

    ''' <summary>
    ''' Names are compared upper-cased. Equal names return 0.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        ' obj is expected to be another ResearchTaskChildViewModel, since TryCast yields Nothing
        ' for any other type. Returning -1 when the other name is greater gives ascending order:
        ' this "alpha" against "Beta" compares "ALPHA" with "BETA" and returns -1.
        Dim lResTaskChild As ResearchTaskChildViewModel = TryCast(obj, ResearchTaskChildViewModel)
        If lResTaskChild.TaskName.ToUpper > TaskName.ToUpper Then
            Return -1
        ElseIf lResTaskChild.TaskName.ToUpper = TaskName.ToUpper Then
            Return 0
        Else
            Return 1
        End If
    End Function
End Class
