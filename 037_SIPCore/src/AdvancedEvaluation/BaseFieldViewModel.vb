' Wraps evaluation form fields for WPF binding. An abstract base holds a FieldBase model and keeps
' working copies of its name and required flag, which reach the model only when Save runs. It also
' exposes commands and visibility flags that depend on the display mode. CreateFieldViewModel
' chooses the concrete subclass from the model's Type. The check-box field owns one child view
' model per option value, and each child calls back into that parent to refresh point totals, to
' clear other selections when only one is allowed, and to remove itself on deletion. Deleting a
' field needs the user's confirmation and a True result from the model's Delete before the
' IFieldDeleted parent is told.
Imports VelneZa.AdvancedEvaluation
Imports VelneZa.AdvancedEvaluation.Models
Imports System.ComponentModel
Imports System.Windows
Imports WPFCommon

Namespace AdvancedEvaluation

Public MustInherit Class BaseFieldViewModel
    Inherits WPFCommon.BaseViewModel

    ''' <summary>
    ''' Selects the screen context; every visibility property below switches on this value, and most
    ''' also check the model's IsTemplate flag.
    ''' </summary>
    Public Enum Mode
        Creation
        Template
        Evaluation
    End Enum

    Protected _type As FieldTypes
    Protected _model As Models.FieldBase
    Protected _isExpanded As Boolean
    Protected _mode As Mode
    ''' <summary>
    ''' Working copy of the model's name: Rename changes only this value, and Save copies it back
    ''' into the model.
    ''' </summary>
    Protected _name As String
    ''' <summary>
    ''' Receives DeleteField only after the user confirms and the model's Delete returns True.
    ''' </summary>
    Protected _parent As IFieldDeleted
    ''' <summary>
    ''' Working copy of the model's Required flag, written back to the model by Save.
    ''' </summary>
    Protected _required As Boolean

    ''' <summary>
    ''' Reads Name and Required from inModel straight away, so inModel must not be Nothing; setting
    ''' IsExpanded through the property raises a change notification.
    ''' </summary>
    Public Sub New(inType As FieldTypes, inModel As Models.FieldBase, inMode As Mode, inParent As IFieldDeleted)
        _type = inType
        _model = inModel
        _mode = inMode
        _name = _model.Name
        _parent = inParent
        _required = inModel.Required
        IsExpanded = True
    End Sub

    ''' <summary>
    ''' Each command calls one of the private handlers further down.
    ''' </summary>
    Public Overloads Property RenameCommand As New WPFCommon.RelayCommand(AddressOf Rename)
    Public Overloads Property DeleteCommand As New WPFCommon.RelayCommand(AddressOf Delete)
    Public Overloads Property MoveToEvaluationCommand As New WPFCommon.RelayCommand(AddressOf MoveToEvaluation)
    Public Overloads Property RemoveFromEvaluationCommand As New WPFCommon.RelayCommand(AddressOf RemoveFromEvaluation)

    Public ReadOnly Property Model As Models.FieldBase
        Get
            Return _model
        End Get
    End Property

    Public ReadOnly Property Id As Long
        Get
            Return _model.Id
        End Get
    End Property

    Public Property IsExpanded As Boolean
        Get
            Return _isExpanded
        End Get
        Set(value As Boolean)
            _isExpanded = value
            OnPropertyChanged("IsExpanded")
        End Set
    End Property

    Public Overridable Property Required As Boolean
        Get
            Return _required
        End Get
        Set(value As Boolean)
            _required = value
            OnPropertyChanged("Required")
        End Set
    End Property

    Public ReadOnly Property AddToEvaluationVisibility As Visibility
        Get
            ' The add-to-evaluation action appears only in Template mode.
            If _mode = BaseFieldViewModel.Mode.Template Then
                Return Visibility.Visible
            Else
                Return Visibility.Collapsed
            End If
        End Get
    End Property

    Public ReadOnly Property RenameVisibility As Visibility
        Get
            ' Visible in Template mode, or in Creation mode for a field that is not a template; a
            ' template field shown in Creation mode gets Collapsed.
            If _mode = BaseFieldViewModel.Mode.Template OrElse (_mode = BaseFieldViewModel.Mode.Creation AndAlso (_model.IsTemplate = False)) Then
                Return Visibility.Visible
            Else
                Return Visibility.Collapsed
            End If
        End Get
    End Property

    Public ReadOnly Property DeleteVisibility As Visibility
        Get
            ' Same rule as RenameVisibility, so rename and delete always appear together.
            If _mode = BaseFieldViewModel.Mode.Template OrElse (_mode = BaseFieldViewModel.Mode.Creation AndAlso (_model.IsTemplate = False)) Then
                Return Visibility.Visible
            Else
                Return Visibility.Collapsed
            End If
        End Get
    End Property

    Public ReadOnly Property PointsVisibility As Visibility
        Get
            ' Points are edited only while creating a form.
            If _mode = BaseFieldViewModel.Mode.Creation Then
                Return Visibility.Visible
            Else
                Return Visibility.Collapsed
            End If
        End Get
    End Property

    Public ReadOnly Property CreationTemplateVisibility As Visibility
        Get
            ' Same rule as RenameVisibility; the check-box option view models reuse this flag.
            If _mode = BaseFieldViewModel.Mode.Template OrElse (_mode = BaseFieldViewModel.Mode.Creation AndAlso (_model.IsTemplate = False)) Then
                Return Visibility.Visible
            Else
                Return Visibility.Collapsed
            End If
        End Get
    End Property

    Public ReadOnly Property RemoveFromEvaluationVisibility As Visibility
        Get
            ' Covers the complementary Creation-mode case: template fields offer removal instead
            ' of rename and delete.
            If _mode = BaseFieldViewModel.Mode.Creation AndAlso (_model.IsTemplate = True) Then
                Return Visibility.Visible
            Else
                Return Visibility.Collapsed
            End If
        End Get
    End Property

    Public ReadOnly Property RequiredVisibility As Visibility
        Get
            ' Unlike rename and delete, this stays Collapsed in Template mode; only non-template
            ' fields in Creation mode show it.
            If _mode = BaseFieldViewModel.Mode.Creation AndAlso (_model.IsTemplate = False) Then
                Return Visibility.Visible
            Else
                Return Visibility.Collapsed
            End If
        End Get
    End Property

    Public ReadOnly Property ValueChanged As Boolean
        Get
            Return _model.ValueChanged
        End Get
    End Property

    Public Overloads Property Name() As String
        Get
            ' Template fields in Creation mode display the localized template word in brackets, so
            ' "Score" is shown as "Score (…)". The setter and Save both use the undecorated _name,
            ' so the suffix never reaches the model.
            If _mode = BaseFieldViewModel.Mode.Creation AndAlso _model.IsTemplate Then
                Return _name + " (" + LngSelect.My.Resources.strings.template + ")"
            Else
                Return _name
            End If
        End Get
        Set(value As String)
            _name = value
            OnPropertyChanged("Name")
        End Set
    End Property

    Public ReadOnly Property Type() As FieldTypes
        Get
            Return _type
        End Get
    End Property

    Public MustOverride Property Points() As Long
    Public MustOverride ReadOnly Property MaximumReachablePoints() As Long

    Private Sub MoveToEvaluation()
        ' Does nothing when no category is selected in the shared edit view model; otherwise the
        ' category receives this view model itself.
        If EditEvaluationViewModel.Instance.SelectedCategory IsNot Nothing Then
            EditEvaluationViewModel.Instance.SelectedCategory.AddFieldTemplate(Me)
        End If
    End Sub

    Private Sub RemoveFromEvaluation()
        If EditEvaluationViewModel.Instance.SelectedCategory IsNot Nothing Then
            EditEvaluationViewModel.Instance.SelectedCategory.RemoveFieldTemplate(Me)
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing for any field type other than check box, slider or text box, so callers must
    ''' check the result.
    ''' </summary>
    Public Shared Function CreateFieldViewModel(f As FieldBase, inMode As Mode, inParent As IFieldDeleted) As BaseFieldViewModel
        If f.Type = FieldTypes.CheckBox Then
            Return New CheckBoxFieldViewModel(f, inMode, inParent)
        ElseIf f.Type = FieldTypes.Slider Then
            Return New SliderFieldViewModel(f, inMode, inParent)
        ElseIf f.Type = FieldTypes.TextBox Then
            Return New TextBoxFieldViewModel(f, inMode, inParent)
        End If
        Return Nothing
    End Function

    Private Sub Rename()
        ' The dialog is prefilled with the undecorated _name; cancelling or entering nothing
        ' yields an empty string and leaves the name unchanged.
        Dim name = InputBox(LngSelect.My.Resources.strings.pleaseEnterName, LngSelect.My.Resources.strings.create, _name)
        If Not String.IsNullOrEmpty(name) Then
            Me.Name = name
        End If
    End Sub

    ''' <summary>
    ''' Only copies the working values into the model; overrides must call this so that name and
    ''' required are not lost.
    ''' </summary>
    Public Overridable Sub Save()
        _model.Name = _name
        _model.Required = _required
    End Sub

    Private Sub Delete()
        ' The parent is removed from only when the user answers Yes and the model's Delete reports
        ' success.
        If Common.Dialogs.SipDialog.Show(LngSelect.My.Resources.strings.doYouReallyWantToDeleteThisEvaluationFormular, "", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
            If _model.Delete Then
                _parent.DeleteField(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Subclasses load temporary values into the model and decide whether the current values
    ''' satisfy Required; EvaluationViewModel.CanSave combines these results across all fields.
    ''' </summary>
    Public MustOverride Sub OpenTemporary()
    Public MustOverride Function CanSave() As Boolean
End Class

''' <summary>
''' Wraps one selectable option of a check-box field; the back-reference to the parent lets point,
''' selection and deletion changes update the parent's totals and list.
''' </summary>
Public Class CheckBoxCategoryValueViewModel
    Inherits WPFCommon.BaseViewModel

    Private _model As Models.FieldCheckBox.CheckBoxValue
    Private _parent As CheckBoxFieldViewModel
    Private _name As String

    Public ReadOnly Property Id As Long
        Get
            Return _model.Id
        End Get
    End Property

    Public Property Points As Long
        Get
            Return _model.Points
        End Get
        Set(value As Long)
            ' Negative input is clamped, so -5 is stored as 0; the parent is then notified so its
            ' Points and MaximumReachablePoints bindings refresh.
            If value < 0 Then value = 0
            _model.Points = value
            OnPropertyChanged("Points")
            _parent.OnPointsChanged()
        End Set
    End Property

    Public Overloads Property RenameCommand As New WPFCommon.RelayCommand(AddressOf Rename)
    Public Overloads Property DeleteCommand As New WPFCommon.RelayCommand(AddressOf Delete)

    Public ReadOnly Property PointsVisibility As Visibility
        Get
            ' Follows the parent field's mode rules rather than keeping its own.
            Return _parent.PointsVisibility
        End Get
    End Property

    Public ReadOnly Property CreationTemplateVisibility As Visibility
        Get
            Return _parent.CreationTemplateVisibility
        End Get
    End Property

    Public Overloads Property Name() As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
            OnPropertyChanged("Name")
        End Set
    End Property

    Public Sub New(inModel As Models.FieldCheckBox.CheckBoxValue, inParent As CheckBoxFieldViewModel)
        _model = inModel
        _parent = inParent
        _name = _model.Name
    End Sub

    Private Sub Rename()
        Dim name = InputBox(LngSelect.My.Resources.strings.pleaseEnterName, LngSelect.My.Resources.strings.create, Me.Name)
        If Not String.IsNullOrEmpty(name) Then
            Me.Name = name
        End If
    End Sub

    Private Sub Delete()
        If Common.Dialogs.SipDialog.Show(LngSelect.My.Resources.strings.doYouReallyWantToDeleteThisEvaluationFormular, "", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
            If _model.Delete Then
                ' The option is removed from both the parent's view-model list and the model's
                ' Values dictionary keyed by Id, so the view and the model stay in step, and then
                ' the parent's totals are refreshed.
                _parent.Values.Remove(Me)
                CType(_parent.Model, Models.FieldCheckBox).Values.Remove(_model.Id)
                _parent.OnPointsChanged()
            End If
        End If
    End Sub

    Public Property Value() As Boolean
        Get
            Return _model.Value
        End Get
        Set(value As Boolean)
            ' In single-selection mode, choosing an option first clears every option, including
            ' this one, and then sets this one; DeselectAll assigns False, so it does not call
            ' back into this branch again.
            If value = True And _parent.AllowMultilpleSelection = False Then
                _parent.DeselectAll()
            End If
            _model.Value = value
            OnPropertyChanged("Value")
        End Set

    End Property

    ''' <summary>
    ''' Writes only the name; Points and Value go straight to the model in their setters.
    ''' </summary>
    Public Sub Save()
        _model.Name = _name
    End Sub

    ''' <summary>
    ''' Re-raises Value after the model changed underneath, for example when the parent opens
    ''' temporary values.
    ''' </summary>
    Public Sub ValueChanged()
        OnPropertyChanged("Value")
    End Sub

End Class

Public Class CheckBoxFieldViewModel
    Inherits BaseFieldViewModel
    ''' <summary>
    ''' Filled once in the constructor with one view model per model value, and extended by
    ''' AddValue.
    ''' </summary>
    Dim _values As New WPFCommon.ThreadsafeObservableCollection(Of CheckBoxCategoryValueViewModel)

    Public Sub New(inModel As Models.FieldBase, inMode As Mode, inParent As IFieldDeleted)
        MyBase.New(FieldTypes.CheckBox, inModel, inMode, inParent)
        Values.Clear()
        ' Assumes the model really is a FieldCheckBox; any other FieldBase makes this cast throw.
        For Each value In CType(_model, Models.FieldCheckBox).Values.Values
            Values.Add(New CheckBoxCategoryValueViewModel(value, Me))
        Next
    End Sub

    Public ReadOnly Property Values() As WPFCommon.ThreadsafeObservableCollection(Of CheckBoxCategoryValueViewModel)
        Get
            Return _values
        End Get
    End Property

    Public Property AllowMultilpleSelection() As Boolean
        Get
            Return CType(_model, Models.FieldCheckBox).AllowMultipleSelection
        End Get
        Set(value As Boolean)
            CType(_model, Models.FieldCheckBox).AllowMultipleSelection = value
            ' MaximumReachablePoints is raised too because its calculation depends on this flag.
            OnPropertiesChanged({"AllowMultilpleSelection", "MaximumReachablePoints"})
        End Set
    End Property

    Public Overrides Property Points As Long
        Get
            ' Adds up the points of all options whether or not they are selected; assignments to
            ' the setter are ignored.
            Dim ret As Long = 0
            For Each val As CheckBoxCategoryValueViewModel In Values
                ret += val.Points
            Next
            Return ret
        End Get
        Set(value As Long)
        End Set
    End Property

    Public Overrides ReadOnly Property MaximumReachablePoints As Long
        Get
            ' With options worth 2, 5 and 3, multiple selection gives 10 and single selection
            ' gives 5; an empty list gives 0 in both cases.
            If AllowMultilpleSelection Then
                Dim ret As Long = 0
                For Each val As CheckBoxCategoryValueViewModel In Values
                    ret += val.Points
                Next
                Return ret
            Else
                Dim ret As Long = 0
                For Each val As CheckBoxCategoryValueViewModel In Values
                    If val.Points > ret Then ret = val.Points
                Next
                Return ret
            End If
        End Get
    End Property

    Public Overloads Property AddValueCommand As New WPFCommon.RelayCommand(AddressOf AddValue)
    Private Sub AddValue()
        Dim name = InputBox(LngSelect.My.Resources.strings.pleaseEnterName, LngSelect.My.Resources.strings.create, "")
        If Not String.IsNullOrEmpty(name) Then
            ' The model may return Nothing, in which case no option is added.
            Dim value = CType(_model, Models.FieldCheckBox).AddValue(name)
            If value IsNot Nothing Then
                _values.Add(New CheckBoxCategoryValueViewModel(value, Me))
            End If
        End If
    End Sub

    Public Sub OnPointsChanged()
        OnPropertiesChanged({"Points", "MaximumReachablePoints"})
    End Sub

    Public Sub DeselectAll()
        For Each value In Values
            value.Value = False
        Next
    End Sub

    Public Overrides Sub Save()
        ' Base values are written first, then each option's name.
        MyBase.Save()
        For Each val As CheckBoxCategoryValueViewModel In Values
            val.Save()
        Next
    End Sub

    Public Overrides Sub OpenTemporary()
        ' The model loads its temporary values first, so each option's refreshed Value reads the
        ' new state.
        _model.OpenTemporary()
        For Each val As CheckBoxCategoryValueViewModel In Values
            val.ValueChanged()
        Next
    End Sub

    Public Overrides Function CanSave() As Boolean
        ' A required field can be saved only when at least one option is selected; a field that is
        ' not required can always be saved.
        If Required Then
            For Each val As CheckBoxCategoryValueViewModel In Values
                If val.Value Then Return True
            Next
            Return False
        Else
            Return True
        End If
    End Function

End Class
End Namespace
