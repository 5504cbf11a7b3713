' Holds the choices made in the create-field dialog: a name, a template flag and
' checkbox/slider/textbox type flags, from which `Type` picks one field type. Every setter that
' affects creation also raises a change for `CreateCommand`, so bound buttons re-check whether it
' can run. Callers read `Type`, `Name` and `IsTemplate` from this object after the dialog closes.
Imports VelneZa.AdvancedEvaluation
Imports WPFCommon
Imports System.ComponentModel

Namespace AdvancedEvaluation
Public Class CreateFieldViewModel
Inherits BaseViewModel
Sub New()
    MyBase.New()
End Sub

Private _isTemplate As Boolean = False
Public Property IsTemplate As Boolean
    Get
        Return _isTemplate
    End Get
    Set(ByVal value As Boolean)
        _isTemplate = value
        OnPropertyChanged("IsTemplate")
    End Set
End Property

Private _name As String = ""
Public Property Name As String
    Get
        Return _name
    End Get
    Set(ByVal value As String)
        _name = value
        OnPropertiesChanged({"Name", "CreateCommand"})
    End Set
End Property

Private _isCheckBox As Boolean = False
Public Property IsCheckBox As Boolean
    Get
        Return _isCheckBox
    End Get
    Set(ByVal value As Boolean)
        _isCheckBox = value
        OnPropertiesChanged({"IsCheckBox", "CreateCommand"})
    End Set
End Property

Private _isSlider As Boolean = False
Public Property IsSlider As Boolean
    Get
        Return _isSlider
    End Get
    Set(ByVal value As Boolean)
        _isSlider = value
        OnPropertiesChanged({"IsSlider", "CreateCommand"})
    End Set
End Property

Private _isTextBox As Boolean = False
Public Property IsTextBox As Boolean
    Get
        Return _isTextBox
    End Get
    Set(ByVal value As Boolean)
        _isTextBox = value
        OnPropertiesChanged({"IsTextBox", "CreateCommand"})
    End Set
End Property

Public ReadOnly Property Type As FieldTypes
    Get
        ' If more than one flag is set, CheckBox wins over Slider and Slider over TextBox. With no
        ' flag set, the type is 0 (no field type).
        If IsCheckBox Then Return FieldTypes.CheckBox
        If IsSlider Then Return FieldTypes.Slider
        If IsTextBox Then Return FieldTypes.TextBox
        Return CType(0, FieldTypes)
    End Get
End Property

''' <summary>
''' The action does nothing; the command only enables the create button once the name is non-empty
''' and at least one type flag is set.
''' </summary>
Public Property CreateCommand As New RelayCommand(Sub() Return, Function() Name.Length > 0 AndAlso (IsCheckBox OrElse IsSlider OrElse IsTextBox))

End Class
End Namespace
