' Represents one task within one project on the user dashboard, with the task's status entries and
' the subset of them drawn in a diagram. AddStatus puts each status into both collections, so
' every status starts out visible in the diagram. SetStatusVisibleCommand then toggles a status in
' or out of DiagramStatus. NewPatents sums the counts of unfinished statuses, and CompareTo orders
' items by task name for sorting.
Imports VelneZa
Imports VelneZa.Tasks
Imports WPFCommon
Imports SIP.Core
Imports System.Text
Imports SIP.Core.Tasks

Public Class TaskProjectChildViewModel
    Inherits BaseViewModel
    Implements IComparable

#Region "Fields"
    Private _task As Task
    Private _project As Projects.Model
    ''' <summary>
    ''' All statuses of this task and project; DiagramStatus holds those currently shown in the
    ''' diagram.
    ''' </summary>
    Private _status As ThreadsafeObservableCollection(Of TaskProjectStatusViewModel)
    Private _diagramStatus As ThreadsafeObservableCollection(Of TaskProjectStatusViewModel)
#End Region

#Region "Constructor"
    Public Sub New(ByVal inTask As Task, inProjectId As Long)
        _task = inTask
        ' Only the project is looked up; the task object is used as passed in.
        _project = Projects.ProjectManager.GetProject(inProjectId)
        _status = New ThreadsafeObservableCollection(Of TaskProjectStatusViewModel)
        _diagramStatus = New ThreadsafeObservableCollection(Of TaskProjectStatusViewModel)
    End Sub
#End Region

#Region "Properties"
    Public ReadOnly Property TaskId() As Long
        Get
            Return _task.Id
        End Get
    End Property

    Public ReadOnly Property ProjectId() As Long
        Get
            Return _project.Id
        End Get
    End Property

    Public ReadOnly Property TaskName As String
        Get
            Return _task.Name
        End Get
    End Property

    Public ReadOnly Property WorkSpaceName As String
        Get
            Return _project.Name
        End Get
    End Property

    Public ReadOnly Property TaskAction As String
        Get
            Dim lTaskActionSB As New StringBuilder
            Dim lTaskType As String = ""
            ' Each flag test overwrites lTaskType, so when several flags are set the last matching
            ' test wins: with assign and evaluate both set, the result uses the evaluate text.
            If (_task.TaskActionType And VelneZa.Tasks.TaskActionType.assign) = VelneZa.Tasks.TaskActionType.assign Then
                lTaskType = LngSelect.My.Resources.strings.assign
            End If
            If (_task.TaskActionType And VelneZa.Tasks.TaskActionType.evaluate) = VelneZa.Tasks.TaskActionType.evaluate Then
                lTaskType = LngSelect.My.Resources.strings.evaluate
            End If
            If (_task.TaskActionType And VelneZa.Tasks.TaskActionType.AdvanceEvaluate) = VelneZa.Tasks.TaskActionType.AdvanceEvaluate Then
                lTaskType = LngSelect.My.Resources.strings.advancedEvaluation
            End If
            ' The builder is still empty at this point, so this test depends only on the read
            ' flag; evaluateOptional, tested next, overrides it.
            If lTaskActionSB.Length = 0 AndAlso (_task.TaskActionType And VelneZa.Tasks.TaskActionType.read) = VelneZa.Tasks.TaskActionType.read Then
                lTaskType = LngSelect.My.Resources.strings.read
            End If
            If (_task.TaskActionType And VelneZa.Tasks.TaskActionType.evaluateOptional) = VelneZa.Tasks.TaskActionType.evaluateOptional Then
                lTaskType = LngSelect.My.Resources.strings.evaluateOptional
            End If
            ' Yields one line made of "- ", the chosen resource text and a line break; with no
            ' matching flag it is "- " followed only by the line break.
            lTaskActionSB.Append(String.Format("- {0}{1}", lTaskType, vbNewLine))
            Return lTaskActionSB.ToString()
        End Get
    End Property

    Public ReadOnly Property Activities As String
        Get
            Return String.Format("{0}:", LngSelect.My.Resources.strings.activities)
        End Get
    End Property

    Public ReadOnly Property OpenPatents As String
        Get
            Return String.Format("{0}: ", LngSelect.My.Resources.strings.openPatents)
        End Get
    End Property

    Public ReadOnly Property Description As String
        Get
            Return _task.Comment
        End Get
    End Property

    Public ReadOnly Property Status() As ThreadsafeObservableCollection(Of TaskProjectStatusViewModel)
        Get
            Return _status
        End Get
    End Property

    Public ReadOnly Property DiagramStatus() As ThreadsafeObservableCollection(Of TaskProjectStatusViewModel)
        Get
            Return _diagramStatus
        End Get
    End Property

    ''' <summary>
    ''' returns the number of new patents for the task
    ''' </summary>
    Public ReadOnly Property NewPatents As Long
        Get
            Dim lPat As Long = 0
            For Each lState As TaskProjectStatusViewModel In Status
                ' Statuses without a TaskItemStat are skipped: counts of 4 (unfinished), 2
                ' (finished) and 3 (no TaskItemStat) give 4.
                If lState.TaskItemStat IsNot Nothing AndAlso Not lState.TaskItemStat.IsFinish Then
                    lPat += lState.Count
                End If
            Next
            Return lPat
        End Get
    End Property
#End Region

#Region "Commands"
    ''' <summary>
    ''' set status visibility in diagram command
    ''' </summary>
    ''' <value></value>
    Public Property SetStatusVisibleCommand() As RelayCommand2 = New RelayCommand2(AddressOf SetStatusVisible)
#End Region

#Region "Command Methods"
    ''' <summary>
    ''' sets the diagram status visibility for a status
    ''' </summary>
    Private Sub SetStatusVisible(ByVal inStatus As Object)
        ' The command parameter must be a TaskProjectStatusViewModel, since DirectCast throws for
        ' any other type. Membership means the status is shown, so removing it hides it and adding
        ' it shows it again.
        Dim lStatus = DirectCast(inStatus, TaskProjectStatusViewModel)
        If DiagramStatus.Contains(lStatus) Then
            DiagramStatus.Remove(lStatus)
        Else
            DiagramStatus.Add(lStatus)
        End If
    End Sub
#End Region

#Region "Methods"
    Public Sub AddStatus(ByVal s As TaskProjectStatusViewModel)
        Status.Add(s)
        DiagramStatus.Add(s)
    End Sub

    ''' <summary>
    ''' Names are compared upper-cased. Equal names return 0.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        ' Same ordering as the research task child: -1 when the other task's upper-cased name is
        ' greater, which gives ascending order under List.Sort.
        Dim lTaskAct = TryCast(obj, TaskProjectChildViewModel)
        If lTaskAct.TaskName.ToUpper() > Me.TaskName.ToUpper Then
            Return -1
        ElseIf lTaskAct.TaskName.ToUpper() = Me.TaskName.ToUpper Then
            Return 0
        Else
            Return 1
        End If
    End Function
#End Region
End Class
