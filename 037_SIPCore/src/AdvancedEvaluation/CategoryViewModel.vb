' Presents one evaluation category and its fields for editing, keeping a separate view model for
' each field in the category model's field dictionary. The constructor builds those view models,
' and later changes go to both the model and the `Fields` collection together. The name is edited
' locally and written back to the model only by `Save`, which then saves each field. Template
' fields created here are also added to the shared
' `EditEvaluationViewModel.Instance.FieldTemplates` list.
Imports VelneZa.AdvancedEvaluation
Imports WPFCommon
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace AdvancedEvaluation
Public Class CategoryViewModel
    Inherits BaseViewModel
    Implements IFieldDeleted

    ''' <summary>
    ''' Field view models are built in the order of the model dictionary's values, all in the mode
    ''' given here and with this category as their parent, so a field's deletion comes back through
    ''' `DeleteField`.
    ''' </summary>
    Public Sub New(ByVal inModel As VelneZa.AdvancedEvaluation.Models.Category, ByVal inMode As BaseFieldViewModel.Mode, ByVal inParent As EvaluationViewModel)
        MyBase.New()
        _parent = inParent
        _name = inModel.Name
        _model = inModel
        _fields = New ThreadsafeObservableCollection(Of BaseFieldViewModel)
        For Each f In _model.Fields.Values
            _fields.Add(BaseFieldViewModel.CreateFieldViewModel(f, inMode, Me))
        Next
    End Sub

    Private ReadOnly _parent As EvaluationViewModel
    Private ReadOnly _model As Models.Category
    Private _name As String = ""
    Private ReadOnly _fields As ThreadsafeObservableCollection(Of BaseFieldViewModel)

    Public ReadOnly Property Id As Long
        Get
            Return _model.Id
        End Get
    End Property

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
            OnPropertyChanged("Name")
        End Set
    End Property

    Public ReadOnly Property Model As Models.Category
        Get
            Return _model
        End Get
    End Property

    Public ReadOnly Property Fields() As ThreadsafeObservableCollection(Of BaseFieldViewModel)
        Get
            Return _fields
        End Get
    End Property

    ''' <summary>
    ''' Sum of the fields' maximums, for example 10 and 5 give 15; a category with no fields gives
    ''' 0.
    ''' </summary>
    Public ReadOnly Property MaximumReachablePoints As Long
        Get
            Return Fields.Sum(Function(c) c.MaximumReachablePoints)
        End Get
    End Property

    ''' <summary>
    ''' Expand and collapse are only enabled while the category has at least one field.
    ''' </summary>
    Public Property ExpandAllCommand As New RelayCommand(AddressOf ExpandAll, Function() Me.Fields.Any)
    Public Property CollapseAllCommand As New RelayCommand(AddressOf CollapseAll, Function() Me.Fields.Any)
    Public Property DeleteCommand As New RelayCommand(AddressOf Delete)
    Public Property RenameCommand As New RelayCommand(AddressOf Rename)

    Public Sub CreateNewField(ByVal fieldTemplates As ThreadsafeObservableCollection(Of BaseFieldViewModel))
        Dim cf As New WindowCreateField()
        System.Windows.Forms.Integration.ElementHost.EnableModelessKeyboardInterop(cf)
        ' `ShowDialog` returns a nullable Boolean, and the branch runs only when the dialog closes
        ' with True.
        If cf.ShowDialog() Then
            Dim createField As CreateFieldViewModel = (CType(cf.DataContext, CreateFieldViewModel))
            Dim newField As VelneZa.AdvancedEvaluation.Models.FieldBase = _model.CreateNewField(createField.Type, createField.Name, createField.IsTemplate)
            ' A Nothing result from the model adds nothing to either list.
            If newField IsNot Nothing Then
                _fields.Add(BaseFieldViewModel.CreateFieldViewModel(newField, BaseFieldViewModel.Mode.Creation, Me))

                If newField.IsTemplate Then
                    ' A template field gets a second view model in Template mode whose parent is
                    ' the editor singleton, so deleting it from the template list goes through the
                    ' editor rather than this category.
                    EditEvaluationViewModel.Instance.FieldTemplates.Add(BaseFieldViewModel.CreateFieldViewModel(newField, BaseFieldViewModel.Mode.Template, EditEvaluationViewModel.Instance))
                End If
            End If
        End If
    End Sub

    Private Sub ExpandAll()
        For Each f As BaseFieldViewModel In Me.Fields
            f.IsExpanded = True
        Next
    End Sub

    Private Sub CollapseAll()
        For Each f As BaseFieldViewModel In Me.Fields
            f.IsExpanded = False
        Next
    End Sub

    Public Sub Delete()
        If Common.Dialogs.SipDialog.Show(LngSelect.My.Resources.strings.doYouReallyWantToDeleteThisEvaluationFormular, "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            ' The parent model dictionary and the parent's category list are only changed after
            ' the model reports a successful delete.
            If _model.Delete() Then
                If _parent.Model.Categories.ContainsKey(Me.Model.Id) Then
                    _parent.Model.Categories.Remove(Me.Model.Id)
                End If
                If _parent.Categories.Contains(Me) Then
                    _parent.Categories.Remove(Me)
                End If
            End If
        End If
    End Sub

    Public Sub AddFieldTemplate(ByVal f As BaseFieldViewModel)
        ' The new view model wraps `f.Model` in Creation mode. `Fields` change notification is
        ' raised whether or not the model accepted the template.
        If Model.AddFieldTemplate(f.Model) Then
            Fields.Add(BaseFieldViewModel.CreateFieldViewModel(f.Model, BaseFieldViewModel.Mode.Creation, Me))
        End If
        OnPropertyChanged("Fields")
    End Sub

    Public Sub RemoveFieldTemplate(ByVal f As BaseFieldViewModel)
        If Model.RemoveFieldTemplate(f.Model) Then
            If Fields.Contains(f) Then
                Fields.Remove(f)
            End If
        End If
        OnPropertyChanged("Fields")
    End Sub

    Private Sub Rename()
        Dim response As String = InputBox(LngSelect.My.Resources.strings.pleaseEnterName, LngSelect.My.Resources.strings.create, Name)
        ' `InputBox` returns an empty string on cancel, so cancelling keeps the current name.
        If Not String.IsNullOrEmpty(response) Then
            Name = response
        End If
    End Sub

    Public Sub Save()
        ' The name is copied to the model first, and then each field saves itself.
        _model.Name = _name
        For Each f In Fields
            f.Save()
        Next
    End Sub

    Public Sub OpenTemporary()
        For Each f In Fields
            f.OpenTemporary()
        Next
    End Sub

    ''' <summary>
    ''' Removes the field by model id from the model dictionary and also drops its view model,
    ''' keeping both in step.
    ''' </summary>
    Public Sub DeleteField(field As BaseFieldViewModel) Implements IFieldDeleted.DeleteField
        If Model.Fields.ContainsKey(field.Model.Id) Then
            Model.Fields.Remove(field.Model.Id)
        End If
        If Fields.Contains(field) Then
            Fields.Remove(field)
        End If
    End Sub
End Class
End Namespace
