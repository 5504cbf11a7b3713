' Lets a Windows Forms host open, refresh and close two WPF evaluation windows: a simple one and
' an advanced one. ShowEvaluation picks which window to use from the login start mode and the
' active task. It then either refreshes a visible window or opens a closed one. The simple view
' model lives as long as this object and is handed to every new simple window. The advanced view
' model is rebuilt on each show. Events from both view models are re-raised, so the host only
' subscribes here.
Imports System.Windows.Interop
Imports System.Windows.Forms.Integration
Imports SIP
Imports SIP.Core.AdvancedEvaluation
Imports VelneZa
Imports VelneZa.Evaluation.Status

Public Class Evaluation_Obsolete

#Region "Fields"

    Private _evaluation As Core.Evaluation.EvaluationWindow_Obsolete = Nothing
    ''' <summary>
    ''' Created once with this object; every recreated simple window gets this same instance, so its
    ''' events stay wired here.
    ''' </summary>
    Private WithEvents _evaluationVm As New Core.Evaluation.EvaluationWindowViewModel_Obsolete
    Private _advancedEvaluation As Core.AdvancedEvaluation.WindowShowEvaluation = Nothing
    ''' <summary>
    ''' Declared WithEvents, so each assignment to this field moves the Handles subscriptions below
    ''' to the new instance.
    ''' </summary>
    Private WithEvents _advancedEvaluationViewModel As Core.AdvancedEvaluation.ShowEvaluationViewModel

#End Region 'Fields

#Region "Events"

    Public Event FamCommentChanged(famId As Integer, memId As Integer, newCmt As String)
    Public Event DocCmtStatChanged(famId As Integer, memId As Integer, docId As Integer, cmtId As Integer, s As Model, sHighest As Model, isDelete As Boolean)
    Public Event AddFldChanged(famId As Long, memId As Long, docId As Long, chngAddFldData As AdditionalFieldDataList)
    Public Event AdvancedEvalChangedEvent()
    Public Event MoveForeward()
    Public Event MoveBackward()

#End Region 'Events

#Region "Properties"

    ''' <summary>
    ''' Returns the simple window and creates it on first use. A window whose native handle is zero
    ''' is replaced by a new one, because a closed WPF window cannot be shown again. Modeless
    ''' keyboard interop is enabled on each access so keystrokes reach the window from the Forms
    ''' message loop.
    ''' </summary>
    Private ReadOnly Property Evaluation As Core.Evaluation.EvaluationWindow_Obsolete
        Get
            If _evaluation Is Nothing Then
                _evaluation = New Core.Evaluation.EvaluationWindow_Obsolete(_evaluationVm)
            End If

            Dim helper = New WindowInteropHelper(_evaluation)
            If helper.Handle = IntPtr.Zero Then
                _evaluation = New Core.Evaluation.EvaluationWindow_Obsolete(_evaluationVm)
            End If


            ElementHost.EnableModelessKeyboardInterop(_evaluation)
            Return _evaluation
        End Get
    End Property

    ''' <summary>
    ''' Reads the backing field, not the Evaluation property, so checking visibility never creates a
    ''' window.
    ''' </summary>
    Private ReadOnly Property IsEvaluationVisible() As Boolean
        Get
            If _evaluation Is Nothing Then
                Return False
            End If
            Return _evaluation.IsVisible
        End Get
    End Property

#End Region 'Properties

#Region "Methods"

    ''' <summary>
    ''' When the window is already visible, openIfClosed is ignored and the window is reloaded.
    ''' parWnd, when given, becomes the owner of a newly shown simple window.
    ''' </summary>
    Public Sub ShowEvaluation(docId As Integer, memId As Integer, famId As Integer, cc As String, docNo As String, kd As String, openIfClosed As Boolean, Optional parWnd As Windows.Forms.Form = Nothing)
        Dim showSimpleEval As Boolean = False
        Dim showAdvancedEval As Boolean = False
        ' A start mode not listed below leaves both flags False, so nothing is shown or updated.
        If VelneZa.User.Login.StartMode = VelneZa.User.InavStartType.CriteriaSelection Then
            showSimpleEval = True
        ElseIf VelneZa.User.Login.StartMode = VelneZa.User.InavStartType.SelectDocumentsFromFam Then
            showSimpleEval = True
        ElseIf VelneZa.User.Login.StartMode = VelneZa.User.InavStartType.CustomSelection Then
            showSimpleEval = True
        ElseIf VelneZa.User.Login.StartMode = VelneZa.User.InavStartType.SelectDocumentsFromProject Then
            showSimpleEval = True
        ElseIf VelneZa.User.Login.StartMode = VelneZa.User.InavStartType.SelectDocumentsFromTask Then
            ' The simple evaluation wins if the task has both. A task with HasSimpleEvaluation
            ' False and HasAdvancedEvaluation True gets the advanced window. A task with neither
            ' falls back to the simple window.
            If Tasks.TaskManager.ActiveTask.HasSimpleEvaluation Then
                showSimpleEval = True
            ElseIf Tasks.TaskManager.ActiveTask.HasAdvancedEvaluation Then
                showAdvancedEval = True
            Else
                showSimpleEval = True
            End If
        ElseIf VelneZa.User.Login.StartMode = VelneZa.User.InavStartType.CustomSelection_IsReadOnly Then
            showSimpleEval = True
        End If

        If showSimpleEval Then
            If IsEvaluationVisible Then
                'update only
                Evaluation.Activate()
                _evaluationVm.Update_Async(docId, memId, famId, cc, docNo, kd)
            Else
                If openIfClosed Then
                    ' The view model is loaded before the window is fetched and shown.
                    _evaluationVm.Update_Async(docId, memId, famId, cc, docNo, kd)
                    Dim wnd = Evaluation
                    ElementHost.EnableModelessKeyboardInterop(wnd)
                    Dim helper = New WindowInteropHelper(wnd)
                    ' A zero owner leaves the window unowned. A form handle makes the WPF window
                    ' owned by that form, so it stays above it.
                    If parWnd Is Nothing Then
                        helper.Owner = IntPtr.Zero
                    Else
                        helper.Owner = parWnd.Handle
                    End If
                    wnd.Show()
                Else
                    'do not show
                End If
            End If
        End If


        If showAdvancedEval Then
            ' Rebuilt from the active task, active project and docId on every call. Through
            ' WithEvents this also rewires the navigation and change handlers.
            _advancedEvaluationViewModel = New Core.AdvancedEvaluation.ShowEvaluationViewModel(Tasks.TaskManager.ActiveTask.Id, Projects.ProjectManager.ActiveProject.Id, docId)

            If _advancedEvaluation Is Nothing Then
                _advancedEvaluation = New Core.AdvancedEvaluation.WindowShowEvaluation(_advancedEvaluationViewModel)
            End If

            Dim helper = New WindowInteropHelper(_advancedEvaluation)
            ' Same rule as the Evaluation property: a window without a handle has been closed and
            ' must be recreated.
            If helper.Handle = IntPtr.Zero Then
                _advancedEvaluation = New Core.AdvancedEvaluation.WindowShowEvaluation(_advancedEvaluationViewModel)
            End If

            ElementHost.EnableModelessKeyboardInterop(_advancedEvaluation)

            ' A visible window gets yet another fresh view model through UpdateData. A hidden
            ' window is shown only when openIfClosed is True.
            If _advancedEvaluation.IsVisible Then
                _advancedEvaluation.Activate()
                _advancedEvaluationViewModel = New Core.AdvancedEvaluation.ShowEvaluationViewModel(Tasks.TaskManager.ActiveTask.Id, Projects.ProjectManager.ActiveProject.Id, docId)
                _advancedEvaluation.UpdateData(_advancedEvaluationViewModel)
            Else
                If openIfClosed Then
                    _advancedEvaluation.Show()
                Else
                    'do not show
                End If
            End If
        End If
    End Sub

    Public Sub Close()
        ' Visibility is checked first, so the Evaluation property is only reached for an existing
        ' window and closing never creates one.
        If IsEvaluationVisible Then
            Evaluation.Close()
        End If
        If _advancedEvaluation IsNot Nothing AndAlso _advancedEvaluation.IsVisible Then
            _advancedEvaluation.Close()
        End If
    End Sub

    ''' <summary>
    ''' Refreshes only the windows that are visible, the simple one first.
    ''' </summary>
    Public Sub UpdateView()
        UpdateSimpleEvaluation()
        UpdateAdvancedEvaluation()
    End Sub

    Private Sub UpdateAdvancedEvaluation()
        If _advancedEvaluation IsNot Nothing AndAlso _advancedEvaluation.IsVisible Then
            ' The view model returned by RefreshData is stored, so its events are handled from now
            ' on.
            _advancedEvaluationViewModel = _advancedEvaluation.RefreshData()
        End If
    End Sub

    Private Sub UpdateSimpleEvaluation()
        If IsEvaluationVisible Then
            _evaluationVm.Update()
        End If
    End Sub

    Public Sub ClearSimpleEvaluation()
        Dim vm = DirectCast(Evaluation.DataContext, Core.Evaluation.EvaluationWindowViewModel_Obsolete)
    End Sub

    ''' <summary>
    ''' Each handler re-raises its view model event with the same arguments, unchanged.
    ''' </summary>
    Private Sub DocCmt_FamCommentChanged(famId As Integer, memId As Integer, newCmt As String) Handles _evaluationVm.FamCommentChanged
        RaiseEvent FamCommentChanged(famId, memId, newCmt)
    End Sub

    Private Sub DocCmt_AddFldChanged(famId As Long, memId As Long, docId As Long, chngAddFldData As AdditionalFieldDataList) Handles _evaluationVm.AddFldChanged
        RaiseEvent AddFldChanged(famId, memId, docId, chngAddFldData)
    End Sub

    Private Sub DocCmt_DocCmtStatChanged(famId As Integer, memId As Integer, docId As Integer, cmtId As Integer, s As Model, sHighest As Model, isDelete As Boolean) Handles _evaluationVm.DocCmtStatChanged
        RaiseEvent DocCmtStatChanged(famId, memId, docId, cmtId, s, sHighest, isDelete)
    End Sub

    Private Sub DocCmt_MoveForeward() Handles _evaluationVm.MoveForeward
        RaiseEvent MoveForeward()
    End Sub

    Private Sub DocCmt_MoveBaackward() Handles _evaluationVm.MoveBackward
        RaiseEvent MoveBackward()
    End Sub

    ''' <summary>
    ''' Navigation from the advanced view model raises the same events as the simple one, so the
    ''' host sees no difference in source.
    ''' </summary>
    Private Sub Adv_DocCmt_MoveForeward() Handles _advancedEvaluationViewModel.MoveForeward
        RaiseEvent MoveForeward()
    End Sub

    Private Sub Adv_DocCmt_MoveBaackward() Handles _advancedEvaluationViewModel.MoveBackward
        RaiseEvent MoveBackward()
    End Sub

    Private Sub AdvEval_DocCmt_DocCmtStatChanged() Handles _advancedEvaluationViewModel.AdvancedEvalChangedEvent
        RaiseEvent AdvancedEvalChangedEvent()
    End Sub

#End Region 'Methods

End Class
