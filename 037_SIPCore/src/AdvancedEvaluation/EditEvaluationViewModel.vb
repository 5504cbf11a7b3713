' Provides the single shared editor state for one evaluation: its categories, flags, selected
' category and a list of field templates. Setting `Evaluation` starts background loads of the
' evaluation and of the templates from the server, then raises notifications so bindings re-read
' the properties that depend on it. Commands create categories, fields and flags, toggle the
' template panel, and save the evaluation together with the current template list. Category view
' models reach the same instance through `Instance` to add new template fields.
Imports VelneZa.AdvancedEvaluation
Imports WPFCommon
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows

Namespace AdvancedEvaluation
Public Class EditEvaluationViewModel
Inherits BaseViewModel
Implements IFieldDeleted

Private Shared _instance As EditEvaluationViewModel

''' <summary>
''' Created lazily on first access; the constructor is private, so this is the only way to get an
''' instance.
''' </summary>
Public Shared ReadOnly Property Instance As EditEvaluationViewModel
    Get
        If _instance Is Nothing Then
            _instance = New EditEvaluationViewModel()
        End If
        Return _instance
    End Get
End Property

Private Sub New()
    MyBase.New()
End Sub

Private _evaluation As EvaluationViewModel
Public Property Evaluation As EvaluationViewModel
    Get
        Return _evaluation
    End Get
    Set(ByVal value As EvaluationViewModel)
        _evaluation = value
        ' A fresh template collection is created before the loads start, so templates for the new
        ' evaluation never mix with those of the previous one.
        _fieldTemplates = New ThreadsafeObservableCollection(Of BaseFieldViewModel)()
        _evaluation.Load_Async()
        LoadFieldTemplates_Async()
        OnPropertyChanged("Evaluation")
        OnPropertyChanged("FieldTemplates")
        OnPropertyChanged("Categories")
        OnPropertyChanged("Flags")
    End Set
End Property

''' <summary>
''' `Categories` and `Flags` forward to the current evaluation, so they change whenever `Evaluation`
''' is replaced.
''' </summary>
Public ReadOnly Property Categories As ThreadsafeObservableCollection(Of CategoryViewModel)
    Get
        Return _evaluation.Categories
    End Get
End Property

Private _selectedCategory As CategoryViewModel = Nothing
Public Property SelectedCategory As CategoryViewModel
    Get
        Return _selectedCategory
    End Get
    Set(ByVal value As CategoryViewModel)
        _selectedCategory = value
        OnPropertyChanged("SelectedCategory")
    End Set
End Property

Private _fieldTemplates As ThreadsafeObservableCollection(Of BaseFieldViewModel)
Public ReadOnly Property FieldTemplates As ThreadsafeObservableCollection(Of BaseFieldViewModel)
    Get
        Return _fieldTemplates
    End Get
End Property

Private _templateVisibility As Visibility = Visibility.Collapsed
Public ReadOnly Property TemplateVisibility As Visibility
    Get
        Return _templateVisibility
    End Get
End Property

Public ReadOnly Property Flags As ThreadsafeObservableCollection(Of FlagViewModel)
    Get
        Return _evaluation.Flags
    End Get
End Property

Private Sub LoadFieldTemplates_Async()
    ' The collection is captured in a local variable, so the thread fills the collection that was
    ' current when it started, even if `Evaluation` is set again meanwhile.
    Dim target = _fieldTemplates
    Dim t = New Thread(Sub() LoadFieldTemplates(target))
    t.Name = "EditEvaluationViewModel::LoadFieldTemplates"
    t.Start()
End Sub

Private Sub LoadFieldTemplates(ByVal target As ThreadsafeObservableCollection(Of BaseFieldViewModel))
    ' Runs on a worker thread. A Nothing result leaves the list empty, and each template becomes a
    ' Template-mode view model parented to this editor.
    Dim lst = Server.GetFieldTemplates()
    If lst IsNot Nothing Then
        For Each f As Models.FieldBase In lst.Values
            target.Add(BaseFieldViewModel.CreateFieldViewModel(f, BaseFieldViewModel.Mode.Template, Me))
        Next
    End If
End Sub

''' <summary>
''' Only removes the view model from the template list; no model or server call happens here.
''' </summary>
Public Sub DeleteField(ByVal field As BaseFieldViewModel) Implements IFieldDeleted.DeleteField
    If FieldTemplates.Contains(field) Then
        FieldTemplates.Remove(field)
    End If
End Sub

Private Sub SetFieldTemplateVisibility()
    If _templateVisibility = Visibility.Collapsed Then
        _templateVisibility = Visibility.Visible
    Else
        _templateVisibility = Visibility.Collapsed
    End If
    OnPropertyChanged("TemplateVisibility")
End Sub

Public Property SetFieldTemplateVisibilityCommand As New RelayCommand(AddressOf SetFieldTemplateVisibility)
Public Property CreateCategoryCommand As New RelayCommand(Sub() _evaluation.CreateNewCategory())
''' <summary>
''' Enabled only while a category is selected, and the new field is created in that category.
''' </summary>
Public Property CreateFieldCommand As New RelayCommand(Sub() SelectedCategory.CreateNewField(FieldTemplates), Function() SelectedCategory IsNot Nothing)

Public Property AddFlagCommand As New RelayCommand(Sub() _evaluation.AddFlag())

Public Property SaveCommand As New RelayCommand(Sub() _evaluation.SaveAll(Me.FieldTemplates))
End Class
End Namespace
