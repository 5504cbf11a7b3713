' Backs a task details editor. The constructor copies a TaskViewModel's text, type flags,
' deadline, priority, status option, users, groups, statuses and folders into editable fields and
' tickable lists, then starts a thread that fills SelectedAdvancedEvaluation. Setters keep the
' priority flags mutually exclusive and Evaluate and AdvanceEvaluate exclusive, raising change
' notifications for the bound view. Results are read back through derived properties such as
' TaskType, Priority and the Selected... collections, which are rebuilt from the current
' selections on every read. A second class wraps a TaskProjectStatus record for display and paints
' a gradient brush from its status colour.
Imports SIP.Core.AdvancedEvaluation
Imports SIP.Core.Projects
Imports SIP.Core.NetworkTree
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Media
Imports VelneZa.Tasks
Imports VelneZa
Imports WPFCommon

Namespace Tasks
    Public Class TaskDetailsViewModel
        Inherits BaseViewModel

#Region "Fields"
        ''' <summary>
        ''' The task being edited; it is read by the constructor, PreSelectedStatusIds,
        ''' PreSelectedFolderIds and LoadInformation, and nothing here writes to it.
        ''' </summary>
        Private ReadOnly _task As TaskViewModel
        Private _name As String
        Private _description As String
        Private _read As Boolean
        Private _assign As Boolean
        Private _evaluate As Boolean
        ''' <summary>
        ''' Only counts together with _evaluate: when both are set, GetBooleansType emits
        ''' EvaluateOptional in place of Evaluate.
        ''' </summary>
        Private _evaluateOptional As Boolean
        Private _advanceEvaluate As Boolean
        Private _useDeadLine As Boolean
        ''' <summary>
        ''' Held as a number but exposed to the view as text through DeadLine.
        ''' </summary>
        Private _deadLine As Long
        Private _taskStatusOption As VelneZa.Tasks.TaskStatusOption
        ''' <summary>
        ''' These four flags behave as a radio group; Priority maps the one that is set to 10, 20,
        ''' 30 or 40, and all four clear means no priority.
        ''' </summary>
        Private _lowPriority As Boolean
        Private _normalPriority As Boolean
        Private _highPriority As Boolean
        Private _urgentPriority As Boolean
        Private _selectedProjects As ObservableCollection(Of ProjectViewModel)
        Private _statusList As ObservableCollection(Of Evaluation.StatusViewModel)
        Private _selectedAdvancedEvaluation As EvaluationViewModel
        ''' <summary>
        ''' Built from the task's folder ids in the constructor; SelectedFolderIds projects the ids
        ''' back out.
        ''' </summary>
        Private _selectedFolders As List(Of FolderViewModel)
        Private _taskStatusList As ObservableCollection(Of TaskStatusViewModel)
#End Region

#Region "Constructors"
        ''' <summary>
        ''' _task must be assigned first, because SetTypeBooleans, the project loops,
        ''' PreSelectedStatusIds and PreSelectedFolderIds all read it.
        ''' </summary>
        Public Sub New(inTask As TaskViewModel)
            Dim wsProjects As Dictionary(Of Long, ProjectViewModel)
            Dim allProjects As Dictionary(Of Long, VelneZa.Projects.Model)


            _task = inTask
            _name = inTask.Name
            _description = inTask.Description
            ' Writes the backing fields directly, so no change notifications are raised and the
            ' setters' Evaluate/AdvanceEvaluate exclusion is not applied to the stored type.
            SetTypeBooleans()
            _useDeadLine = inTask.UseDeadline
            _deadLine = inTask.Deadline

            ' Goes through the setters so the other three flags are cleared. A stored priority
            ' outside 10, 20, 30 and 40, e.g. 25, sets no flag, so Priority reads 0 and
            ' UsePriority False. A task without priority opens as Normal, so Priority then reads
            ' 20.
            If inTask.UsePriority = True Then
                If inTask.Priority = 10 Then
                    LowPriority = True
                ElseIf inTask.Priority = 20 Then
                    NormalPriority = True
                ElseIf inTask.Priority = 30 Then
                    HighPriority = True
                ElseIf inTask.Priority = 40 Then
                    UrgentPriority = True
                End If
            Else
                NormalPriority = True
            End If

            _taskStatusOption = inTask.TaskStatusOption
            ' No option (0) is shown as AnyUser, so saving writes AnyUser back instead of 0.
            If _taskStatusOption = 0 Then _taskStatusOption = TaskStatusOption.AnyUser

            _selectedProjects = New ObservableCollection(Of ProjectViewModel)
            wsProjects = New Dictionary(Of Long, ProjectViewModel)

            ' Makes one ProjectViewModel per project id found in the task's users or groups, but
            ' only for ids present in this list; ids missing from it are dropped together with
            ' their users and groups.
            allProjects = VelneZa.Projects.ProjectManager.GetProjectList()
            For Each idProject As Long In _task.Users.Keys
                If Not wsProjects.ContainsKey(idProject) Then
                    If allProjects.ContainsKey(idProject) Then
                        wsProjects.Add(idProject, New ProjectViewModel(allProjects(idProject)))
                        ' Copies the task's chosen user ids for this project into the new model.
                        For Each idUser As Long In _task.Users(idProject)
                            wsProjects(idProject).TaskSelectedUserIds.Add(idUser)
                        Next
                    End If
                Else
                    For Each idUser As Long In _task.Users(idProject)
                        wsProjects(idProject).TaskSelectedUserIds.Add(idUser)
                    Next
                End If
            Next

            ' Group ids are matched by Id against the project's TaskGroups and ticked, and an id
            ' with no matching group is ignored. A model created by the users loop is reused, so a
            ' project with both users and groups gets a single model.
            For Each idProject As Long In _task.Groups.Keys
                If Not wsProjects.ContainsKey(idProject) Then
                    If allProjects.ContainsKey(idProject) Then
                        wsProjects.Add(idProject, New ProjectViewModel(allProjects(idProject)))
                        For Each idGroup As Long In _task.Groups(idProject)
                            For Each group As GroupViewModel In wsProjects(idProject).TaskGroups
                                If idGroup = group.Id Then
                                    group.Selected = True
                                End If
                            Next
                        Next
                    End If
                Else
                    For Each idGroup As Long In _task.Groups(idProject)
                        For Each group As GroupViewModel In wsProjects(idProject).TaskGroups
                            If idGroup = group.Id Then
                                group.Selected = True
                            End If
                        Next
                    Next
                End If
            Next

            ' Publishes the merged models into SelectedProjects, which SelectedUsers and
            ' SelectedGroups read back.
            For Each wsProject As ProjectViewModel In wsProjects.Values
                SelectedProjects.Add(wsProject)
            Next

            _taskStatusList = New ObservableCollection(Of TaskStatusViewModel)

            ' Offers every task status that is not Edit-type and ticks those whose ID is among the
            ' task's TaskStatusIds; the TaskStatusIds property reads the ticks back.
            For Each item As TaskStat In TaskStatusManager.GetTaskStatus().Values
                If Not item.Type = TaskStatType.Edit Then
                    Dim tsvm As New TaskStatusViewModel(item)
                    If _task.TaskStatusIds.Contains(item.ID) Then
                        tsvm.Selected = True
                    End If
                    TaskStatusList.Add(tsvm)
                End If
            Next


            ' The comment statuses to offer, the task's own ones ticked; its folders as chosen so far.
            _statusList = New ObservableCollection(Of Evaluation.StatusViewModel)
            For Each s In VelneZa.Evaluation.DocCmt.GetStatusList().Values
                _statusList.Add(New Evaluation.StatusViewModel(s) With {.IsSelected = PreSelectedStatusIds.Contains(s.Id)})
            Next
            ' Each stored folder id is wrapped in a SegmentModel-backed FolderViewModel.
            _selectedFolders = (From id In PreSelectedFolderIds Select New FolderViewModel(New SegmentModel(id))).ToList

            ' Runs last so the worker thread sees a fully built object; SelectedAdvancedEvaluation
            ' stays Nothing until that thread finishes.
            LoadInformation_Async()
        End Sub
#End Region

#Region "Properties"
        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = value
                OnPropertyChanged("Name")
            End Set
        End Property
        Public Property Description As String
            Get
                Return _description
            End Get
            Set(value As String)
                _description = value
                OnPropertyChanged("Description")
            End Set
        End Property
        ''' <summary>
        ''' Recomputed from the flags on every read, so it reflects the ticks changed in the view.
        ''' </summary>
        Public ReadOnly Property TaskType As TaskActionType
            Get
                Return GetBooleansType()
            End Get
        End Property
        Public Property Read As Boolean
            Get
                Return _read
            End Get
            Set(value As Boolean)
                _read = value
                OnPropertyChanged("Read")
            End Set
        End Property
        Public Property Assign As Boolean
            Get
                Return _assign
            End Get
            Set(value As Boolean)
                _assign = value
                ' Also notifies AssignVisibility, which is derived from _assign.
                OnPropertiesChanged({"Assign", "AssignVisibility"})
            End Set
        End Property
        Public Property Evaluate As Boolean
            Get
                Return _evaluate
            End Get
            Set(value As Boolean)
                _evaluate = value
                ' Ticking Evaluate clears AdvanceEvaluate through that setter, which is called
                ' with False and so does not call back. Unticking Evaluate leaves AdvanceEvaluate
                ' unchanged.
                If value = True Then
                    AdvanceEvaluate = False
                End If
                OnPropertiesChanged({"Evaluate", "EvaluateVisibility"})
            End Set
        End Property
        Public Property EvaluateOptional As Boolean
            Get
                Return _evaluateOptional
            End Get
            Set(value As Boolean)
                _evaluateOptional = value
                OnPropertyChanged("EvaluateOptional")
            End Set
        End Property
        Public Property AdvanceEvaluate As Boolean
            Get
                Return _advanceEvaluate
            End Get
            Set(value As Boolean)
                _advanceEvaluate = value
                ' Mirrors Evaluate: ticking this clears Evaluate. EvaluateOptional keeps its value
                ' but only counts in TaskType while Evaluate is set.
                If value = True Then
                    Evaluate = False
                End If
                OnPropertiesChanged({"AdvanceEvaluate", "AdvanceEvaluateVisibility"})
            End Set
        End Property
        Public Property UseDeadLine As Boolean
            Get
                Return _useDeadLine
            End Get
            Set(value As Boolean)
                _useDeadLine = value
                OnPropertyChanged("UseDeadLine")
            End Set
        End Property
        ''' <summary>
        ''' Text bridge for _deadLine. Non-numeric input, including empty text, stores 0; numeric
        ''' input is converted with CLng, which rounds, so "12.7" stores 13.
        ''' </summary>
        Public Property DeadLine As String
            Get
                Return _deadLine.ToString()
            End Get
            Set(value As String)
                If IsNumeric(value) Then
                    _deadLine = CLng(value)
                Else
                    _deadLine = 0
                End If
                OnPropertyChanged("DeadLine")
            End Set
        End Property
        Public ReadOnly Property AssignVisibility As Visibility
            Get
                If _assign = True Then
                    Return Visibility.Visible
                Else
                    Return Visibility.Collapsed
                End If
            End Get
        End Property
        Public ReadOnly Property EvaluateVisibility As Visibility
            Get
                If _evaluate = True Then
                    Return Visibility.Visible
                Else
                    Return Visibility.Collapsed
                End If
            End Get
        End Property
        Public ReadOnly Property AdvanceEvaluateVisibility As Visibility
            Get
                If _advanceEvaluate = True Then
                    Return Visibility.Visible
                Else
                    Return Visibility.Collapsed
                End If
            End Get
        End Property
        ''' <summary>
        ''' The setter replaces the whole collection; SelectedUsers and SelectedGroups read
        ''' whichever collection is current.
        ''' </summary>
        Public Property SelectedProjects As ObservableCollection(Of ProjectViewModel)
            Get
                Return _selectedProjects
            End Get
            Set(value As ObservableCollection(Of ProjectViewModel))
                _selectedProjects = value
                OnPropertyChanged("SelectedProjects")
            End Set
        End Property
        Public Property TaskStatusOption As VelneZa.Tasks.TaskStatusOption
            Get
                Return _taskStatusOption
            End Get
            Set(value As VelneZa.Tasks.TaskStatusOption)
                _taskStatusOption = value
                OnPropertyChanged("TaskStatusOption")
            End Set
        End Property
        Public Property LowPriority As Boolean
            Get
                Return _lowPriority
            End Get
            Set(value As Boolean)
                _lowPriority = value
                ' Setting any priority True clears the other three through their setters, each
                ' called with False so nothing recurses. Setting one False clears only that flag,
                ' which can leave no priority.
                If value = True Then
                    UrgentPriority = False
                    HighPriority = False
                    NormalPriority = False
                End If
                OnPropertyChanged("LowPriority")
            End Set
        End Property
        Public Property NormalPriority As Boolean
            Get
                Return _normalPriority
            End Get
            Set(value As Boolean)
                _normalPriority = value
                If value = True Then
                    UrgentPriority = False
                    HighPriority = False
                    LowPriority = False
                End If
                OnPropertyChanged("NormalPriority")
            End Set
        End Property
        Public Property HighPriority As Boolean
            Get
                Return _highPriority
            End Get
            Set(value As Boolean)
                _highPriority = value
                If value = True Then
                    UrgentPriority = False
                    NormalPriority = False
                    LowPriority = False
                End If
                OnPropertyChanged("HighPriority")
            End Set
        End Property
        Public Property UrgentPriority As Boolean
            Get
                Return _urgentPriority
            End Get
            Set(value As Boolean)
                _urgentPriority = value
                If value = True Then
                    HighPriority = False
                    NormalPriority = False
                    LowPriority = False
                End If
                OnPropertyChanged("UrgentPriority")
            End Set
        End Property
        ''' <summary>
        ''' False only when all four flags are clear, e.g. after the user unticks the current
        ''' priority or after an unrecognised stored value.
        ''' </summary>
        Public ReadOnly Property UsePriority As Boolean
            Get
                If LowPriority OrElse NormalPriority OrElse HighPriority OrElse UrgentPriority Then Return True
                Return False
            End Get
        End Property
        Public ReadOnly Property Priority As Long
            Get
                ' The fields are written only by the four setters, and each one clears the others
                ' when set, so at most one flag is True and the first match is the only one.
                If LowPriority Then
                    Return 10
                ElseIf NormalPriority Then
                    Return 20
                ElseIf HighPriority Then
                    Return 30
                ElseIf UrgentPriority Then
                    Return 40
                End If
                Return 0
            End Get
        End Property
        Public ReadOnly Property SelectedUsers As Dictionary(Of Long, List(Of Long))
            Get
                Dim res As New Dictionary(Of Long, List(Of Long))


                ' Every selected project gets an entry even if it has no users, e.g. a project
                ' chosen only for its groups maps to an empty list.
                For Each wsProject As ProjectViewModel In SelectedProjects
                    res.Add(wsProject.Id, New List(Of Long))
                    For Each idUser As Long In wsProject.TaskSelectedUserIds
                        res(wsProject.Id).Add(idUser)
                    Next
                Next

                Return res
            End Get
        End Property
        Public ReadOnly Property SelectedGroups As Dictionary(Of Long, List(Of Long))
            Get
                Dim res As New Dictionary(Of Long, List(Of Long))


                ' Same shape as SelectedUsers, but each list holds the ids of the project's ticked
                ' groups.
                For Each wsProject As ProjectViewModel In SelectedProjects
                    res.Add(wsProject.Id, New List(Of Long))
                    For Each userGroup As GroupViewModel In wsProject.TaskGroups
                        If userGroup.Selected = True Then
                            res(wsProject.Id).Add(userGroup.Id)
                        End If
                    Next
                Next

                Return res
            End Get
        End Property
        Public ReadOnly Property SelectedFolderIds As List(Of Long)
            Get
                Dim res As New List(Of Long)

                ' A Nothing folder list yields an empty list rather than Nothing.
                If Not SelectedFolders Is Nothing Then
                    res.AddRange((From item As FolderViewModel In SelectedFolders Select item.Id))
                End If

                Return res
            End Get
        End Property
        Public Property StatusList As ObservableCollection(Of Evaluation.StatusViewModel)
            Get
                Return _statusList
            End Get
            Set(value As ObservableCollection(Of Evaluation.StatusViewModel))
                _statusList = value
                OnPropertyChanged("StatusList")
            End Set
        End Property
        Public ReadOnly Property PreSelectedStatusIds As Long()
            Get
                ' The keys of the task's DocCmtStatus, used by the constructor to tick entries in
                ' StatusList.
                Dim l As New List(Of Long)(_task.DocCmtStatus.Keys)
                Return l.ToArray()
            End Get
        End Property
        Public ReadOnly Property SelectedStatusIds As Dictionary(Of Long, Boolean)
            Get
                Dim res As New Dictionary(Of Long, Boolean)

                ' Includes only ticked statuses, each mapped to False.
                For Each status As Evaluation.StatusViewModel In StatusList
                    If status.IsSelected = True Then
                        res.Add(status.Id, False)
                    End If
                Next

                Return res
            End Get
        End Property
        Public ReadOnly Property SelectedAdvancedEvaluationId As Long
            Get
                ' Returns 0 when nothing is selected, including while LoadInformation is still
                ' running or after it found no match.
                If SelectedAdvancedEvaluation Is Nothing Then Return 0
                Return SelectedAdvancedEvaluation.Id
            End Get
        End Property
        Public Property SelectedAdvancedEvaluation As AdvancedEvaluation.EvaluationViewModel
            Get
                Return _selectedAdvancedEvaluation
            End Get
            Set(value As AdvancedEvaluation.EvaluationViewModel)
                _selectedAdvancedEvaluation = value
                OnPropertyChanged("SelectedAdvancedEvaluation")
            End Set
        End Property
        Public Property SelectedFolders As List(Of NetworkTree.FolderViewModel)
            Get
                Return _selectedFolders
            End Get
            Set(value As List(Of NetworkTree.FolderViewModel))
                _selectedFolders = value
                OnPropertyChanged("SelectedFolders")
            End Set
        End Property
        Public ReadOnly Property PreSelectedFolderIds As Long()
            Get
                ' Source of the initial SelectedFolders only; later edits change SelectedFolders,
                ' not this.
                Return _task.FolderIds.ToArray()
            End Get
        End Property
        Public Property TaskStatusList As ObservableCollection(Of TaskStatusViewModel)
            Get
                Return _taskStatusList
            End Get
            Set(value As ObservableCollection(Of TaskStatusViewModel))
                _taskStatusList = value
            End Set
        End Property
        Public ReadOnly Property TaskStatusIds As List(Of Long)
            Get
                ' Recomputed from the ticks on every read.
                Return (From t As TaskStatusViewModel In TaskStatusList Where t.Selected = True Select t.Id).ToList()
            End Get
        End Property


#End Region

#Region "Methods"
        ''' <summary>
        ''' Clears all five flags, then sets each one whose bit is in the stored type.
        ''' EvaluateOptional also sets _evaluate, so e.g. Read Or EvaluateOptional opens with Read,
        ''' Evaluate and EvaluateOptional all set.
        ''' </summary>
        Private Sub SetTypeBooleans()
            _read = False
            _assign = False
            _evaluate = False
            _advanceEvaluate = False
            _evaluateOptional = False

            If (_task.Type And TaskActionType.Read) = TaskActionType.Read Then _read = True
            If (_task.Type And TaskActionType.Assign) = TaskActionType.Assign Then _assign = True
            If (_task.Type And TaskActionType.Evaluate) = TaskActionType.Evaluate Then _evaluate = True
            If (_task.Type And TaskActionType.AdvanceEvaluate) = TaskActionType.AdvanceEvaluate Then _advanceEvaluate = True
            If (_task.Type And TaskActionType.EvaluateOptional) = TaskActionType.EvaluateOptional Then
                _evaluate = True
                _evaluateOptional = True
            End If
        End Sub
        ''' <summary>
        ''' Inverse of SetTypeBooleans, starting from no bits, and it never emits both Evaluate and
        ''' EvaluateOptional. E.g. Evaluate ticked with _evaluateOptional True gives
        ''' EvaluateOptional; unticking Evaluate drops both bits even though _evaluateOptional stays
        ''' True.
        ''' </summary>
        Private Function GetBooleansType() As TaskActionType
            Dim type As TaskActionType

            If _read = True Then type = type Or TaskActionType.Read
            If _assign = True Then type = type Or TaskActionType.Assign
            If _evaluate = True AndAlso _evaluateOptional = True Then type = type Or TaskActionType.EvaluateOptional
            If _evaluate = True AndAlso _evaluateOptional = False Then type = type Or TaskActionType.Evaluate
            If _advanceEvaluate = True Then type = type Or TaskActionType.AdvanceEvaluate

            Return type
        End Function

        Private Sub LoadInformation_Async()
            ' A dedicated named thread keeps the server call out of the constructor; the property
            ' it sets raises its change notification from that thread.
            Dim th As New System.Threading.Thread(Sub() LoadInformation()) With {.Name = "TaskDetailsViewModel::LoadInformation_Async"}

            th.Start()

        End Sub
        Private Sub LoadInformation()
            Dim evaluations As List(Of VelneZa.AdvancedEvaluation.Models.Evaluation)

            ' Tests the type stored on the task, not the current AdvanceEvaluate checkbox.
            ' A failed server call is shown and leaves SelectedAdvancedEvaluation unchanged;
            ' uncaught on this thread it would end the program.
            Try
                If (_task.Type And TaskActionType.AdvanceEvaluate) = TaskActionType.AdvanceEvaluate Then
                    evaluations = VelneZa.AdvancedEvaluation.Server.GetOverview()
                    For Each e As VelneZa.AdvancedEvaluation.Models.Evaluation In evaluations
                        ' Takes the first overview entry whose Id equals the task's
                        ' AdvancedEvaluationId; with no match the selection stays Nothing.
                        If e.Id = _task.AdvancedEvaluationId Then
                            SelectedAdvancedEvaluation = New EvaluationViewModel(e, BaseFieldViewModel.Mode.Creation)
                            Exit For
                        End If
                    Next
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        End Sub
#End Region
    End Class

    ''' <summary>
    ''' Read-only display wrapper over a TaskProjectStatus; its task, project and status are looked
    ''' up through their managers on each read, not cached.
    ''' </summary>
    Public Class TaskProjectStatusViewModel
        Inherits BaseViewModel
        Private ReadOnly _model As TaskProjectStatus
        ''' <summary>
        ''' Lightness range and scale factors for ChangeLightness: lightness 1 maps to coefficient 1
        ''' and lightness 10 maps to 0.4.
        ''' </summary>
        Private Const MinLightness As Integer = 1
        Private Const MaxLightness As Integer = 10
        Private Const MinLightnessCoef As Single = 1
        Private Const MaxLightnessCoef As Single = 0.4!

        Public Sub New(inModel As TaskProjectStatus)
            _model = inModel
        End Sub
        Public ReadOnly Property Count As Long
            Get
                Return _model.Count
            End Get
        End Property
        Public ReadOnly Property Task As VelneZa.Tasks.Task
            Get
                Return VelneZa.Tasks.TaskManager.GetTask(_model.TaskId)
            End Get
        End Property
        Public ReadOnly Property Project As VelneZa.Projects.Model
            Get
                Return VelneZa.Projects.ProjectManager.GetProject(_model.PrjId)
            End Get
        End Property
        Public ReadOnly Property TaskItemStat As VelneZa.Tasks.TaskStat
            Get
                Return VelneZa.Tasks.TaskStatusManager.GetTaskStatus(_model.StatId)
            End Get
        End Property
        Public ReadOnly Property Status As String
            Get
                ' A status id with no matching status shows "???".
                If TaskItemStat Is Nothing Then Return "???"
                Return TaskItemStat.Text
            End Get
        End Property
        Public ReadOnly Property StatusColor As RadialGradientBrush
            Get
                Dim startingColor As Color
                Dim endingColor As Color
                ' With no status found the brush uses a fixed OrangeRed to LightBlue pair.
                ' Otherwise the status colour string is parsed by ColorConverter and fades to a
                ' darker shade of itself. TaskItemStat repeats the lookup on each use.
                If TaskItemStat Is Nothing Then
                    startingColor = Colors.OrangeRed
                    endingColor = Colors.LightBlue
                Else
                    startingColor = CType(ColorConverter.ConvertFromString(TaskItemStat.Color), Color)
                    ' Lightness 4 gives coefficient 0.8, so e.g. a red channel of 200 becomes 160.
                    endingColor = ChangeLightness(startingColor, 4)
                End If
                Dim stops As New GradientStopCollection
                stops.Add(New GradientStop(startingColor, 0))
                stops.Add(New GradientStop(endingColor, 1))
                Return New RadialGradientBrush(stops) _
                       With {
                           .GradientOrigin = New Point(-0.1, -0.1),
                           .Center = New Point(0.075, 0.015),
                           .RadiusX = 1.05,
                           .RadiusY = 0.9}
            End Get
        End Property
        ''' <summary>
        ''' Clamps lightness to 1..10 and scales each RGB channel by a coefficient that falls
        ''' linearly from 1 to 0.4, so higher values give darker colours. Alpha is not carried over,
        ''' and FromRgb returns an opaque colour.
        ''' </summary>
        Public Shared Function ChangeLightness(clr As Color, lightness As Integer) As Color
            If lightness < MinLightness Then
                lightness = MinLightness
            ElseIf lightness > MaxLightness Then
                lightness = MaxLightness
            End If

            ' With these constants this works out to 1 - (lightness - 1) / 15: 1 gives 1, 4 gives
            ' 0.8 and 10 gives 0.4. The coefficient never exceeds 1, so each scaled channel stays
            ' within byte range.
            Dim coef As Single = 1 + (lightness - 1) * (MinLightnessCoef - MaxLightnessCoef) / (MinLightness - MaxLightness)

            Return Color.FromRgb(
                CByte(clr.R * coef),
                CByte(clr.G * coef),
                CByte(clr.B * coef)
                )
        End Function
    End Class
End Namespace
