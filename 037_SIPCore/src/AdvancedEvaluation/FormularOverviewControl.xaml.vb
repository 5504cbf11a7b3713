' Shows the list of evaluation forms, fetched from the server on a worker thread, and lets the
' user delete one or create a new one. `FormularList` and `SelectedFormular` are dependency
' properties for binding. All changes made by the background load go through the dispatcher to the
' UI thread. Creating an evaluation adds it to the list and then opens the edit window modally.
Imports VelneZa.AdvancedEvaluation
Imports WPFCommon
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Windows
Imports VelneZa

Namespace AdvancedEvaluation
''' <summary>
''' Interaction logic for FormularOverviewControl.xaml
''' </summary>
Public Class FormularOverviewControl
    Public Sub New()
        MyBase.New()
        InitializeComponent()

        ' Skipped in the designer so that design-time rendering does not call the server.
        If Not DesignerProperties.GetIsInDesignMode(Me) Then
            Me.LoadInformation_Async()
        End If
    End Sub

    Public Shared ReadOnly FormularListProperty As DependencyProperty = DependencyProperty.Register("FormularList", GetType(ObservableCollection(Of EvaluationViewModel)), GetType(FormularOverviewControl))
    Public Property FormularList As ObservableCollection(Of EvaluationViewModel)
        Get
            Return DirectCast(GetValue(FormularListProperty), ObservableCollection(Of EvaluationViewModel))
        End Get
        Set(ByVal value As ObservableCollection(Of EvaluationViewModel))
            SetValue(FormularListProperty, value)
        End Set
    End Property

    Public Shared ReadOnly SelectedFormularProperty As DependencyProperty = DependencyProperty.Register("SelectedFormular", GetType(EvaluationViewModel), GetType(FormularOverviewControl))
    Public Property SelectedFormular As EvaluationViewModel
        Get
            Return DirectCast(GetValue(SelectedFormularProperty), EvaluationViewModel)
        End Get
        Set(ByVal value As EvaluationViewModel)
            SetValue(SelectedFormularProperty, value)
        End Set
    End Property

    Public Property DeleteCommand As New RelayCommand2(AddressOf Delete)
    Public Property CreateNewEvaluationCommand As New RelayCommand(Sub() CreateNewEvaluation())

    Private Sub LoadInformation_Async()
        Dim t = New System.Threading.Thread(Sub() LoadInformation())
        t.Name = "FormularOverviewControl::LoadInformation_Async"
        t.Start()
    End Sub

    Private Sub LoadInformation()
        Dim lst As List(Of Models.Evaluation) = Server.GetOverview()
        If lst IsNot Nothing Then
            ' Dependency properties and the bound collection belong to the UI thread, so each
            ' change is marshalled with `Dispatcher.Invoke`. A new collection replaces the old
            ' one, and the items are added one by one. If the server returns Nothing, the list is
            ' left as it was.
            Dispatcher.Invoke(Sub() FormularList = New ObservableCollection(Of EvaluationViewModel)())

            For Each p As Models.Evaluation In lst
                Dispatcher.Invoke(Sub() FormularList.Add(New EvaluationViewModel(p, BaseFieldViewModel.Mode.Creation)))
            Next
        End If
    End Sub

    Private Sub Delete(ByVal evalFormular As Object)
        ' `RelayCommand2` passes the command parameter, which is expected to be an
        ' `EvaluationViewModel`. The item is removed from the list after its `Delete` call.
        Dim evalFormularVM As EvaluationViewModel = DirectCast(evalFormular, EvaluationViewModel)

        evalFormularVM.Delete()
        FormularList.Remove(evalFormularVM)
    End Sub

    Private Sub CreateNewEvaluation()
        Dim evaluationName As String = InputBox(LngSelect.My.Resources.strings.pleaseEnterName, LngSelect.My.Resources.strings.createEvaluation)

        ' `InputBox` returns an empty string on cancel, so cancelling creates nothing.
        If Not String.IsNullOrEmpty(evaluationName) Then
            Dim newModel As Models.Evaluation = Server.CreateNewEvaluation(evaluationName)

            If newModel IsNot Nothing Then
                Dim asevm As EvaluationViewModel = New EvaluationViewModel(newModel, BaseFieldViewModel.Mode.Creation)

                ' The list may still be Nothing if the background load has not finished or
                ' returned nothing, so it is created here before the new item is added.
                If FormularList Is Nothing Then
                    FormularList = New ObservableCollection(Of EvaluationViewModel)()
                End If
                FormularList.Add(asevm)
                Dim newWindow As WindowEditEvaluationFormular = New WindowEditEvaluationFormular(asevm)
                newWindow.ShowDialog()
            Else
                System.Windows.Forms.MessageBox.Show("Error! Cannot create new evaluation")
            End If
        End If
    End Sub
End Class
End Namespace
