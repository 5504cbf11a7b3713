' View models for slider and text-box evaluation fields. Each one passes its properties through to
' the _model held by the base class, casting it to the matching field model, and raises change
' notifications so bound controls refresh. Points are clamped at zero, and each class derives
' MaximumReachablePoints from them in its own way. The slider keeps its minimum below its maximum
' and forces the minimum to zero when the field is required. CanSave checks the entered value only
' when the field is required.
Imports VelneZa.AdvancedEvaluation.Models

Namespace AdvancedEvaluation
  Public Class SliderFieldViewModel
    Inherits BaseFieldViewModel

    Public Sub New(inModel As FieldBase, inMode As Mode, ByVal inParent As IFieldDeleted)
      MyBase.New(VelneZa.AdvancedEvaluation.FieldTypes.Slider, inModel, inMode, inParent)
    End Sub

    ''' <summary>
    ''' A negative value is stored as 0. MaximumReachablePoints is notified as well, because it is
    ''' computed from Points.
    ''' </summary>
    Public Overrides Property Points As Long
      Get
        Return _model.Points
      End Get
      Set(value As Long)
        If (value < 0) Then
          value = 0
        End If
        _model.Points = value
        OnPropertyChanged("Points")
        OnPropertyChanged("MaximumReachablePoints")
      End Set
    End Property

    Public Overrides ReadOnly Property MaximumReachablePoints() As Long
      Get
        ' The reachable score is the top slider value times the points per step; for example,
        ' MaxValue 10 and Points 3 give 30.
        Return MaxValue * Points
      End Get
    End Property

    Public Property MinValue As Long
      Get
        Return DirectCast(_model, FieldSlider).MinValue
      End Get
      Set(value As Long)
        ' A rejected value (negative, or not below MaxValue) still raises MinValue, so a bound
        ' control reads the stored value back and shows it again. With MaxValue 10, setting 10 is
        ' rejected and 9 is stored.
        If (value < 0) Then
          OnPropertyChanged("MinValue")
        ElseIf (value >= MaxValue) Then
          OnPropertyChanged("MinValue")
        Else
          DirectCast(_model, FieldSlider).MinValue = value

          OnPropertyChanged("MinValue")
        End If
      End Set
    End Property

    Public Property MaxValue As Long
      Get
        Return DirectCast(_model, FieldSlider).MaxValue
      End Get
      Set(value As Long)
        ' Same rule as MinValue the other way round: the maximum must stay above MinValue. Only an
        ' accepted value changes MaximumReachablePoints, so only then is it notified.
        If (value < 0) Then
          OnPropertyChanged("MaxValue")
        ElseIf (value <= MinValue) Then
          OnPropertyChanged("MaxValue")
        Else
          DirectCast(_model, FieldSlider).MaxValue = value

          OnPropertyChanged("MaxValue")
          OnPropertyChanged("MaximumReachablePoints")
        End If
      End Set
    End Property

    Public Property Value As Long
      Get
        Return DirectCast(_model, FieldSlider).Value
      End Get
      Set(value As Long)
        ' The value is stored without being checked against MinValue or MaxValue.
        DirectCast(_model, FieldSlider).Value = value

        OnPropertyChanged("Value")
      End Set
    End Property

    Public Overrides Property Required() As Boolean
      Get
        Return MyBase.Required
      End Get
      Set(value As Boolean)
        MyBase.Required = value

        ' A required slider has its minimum set to 0 directly on the model, bypassing the MinValue
        ' checks. MinValueEnabled is notified because it follows Required.
        If Required Then
          DirectCast(_model, FieldSlider).MinValue = 0
        End If

        OnPropertiesChanged("MinValueEnabled", "MinValue")
      End Set
    End Property

    Public ReadOnly Property MinValueEnabled As Boolean
      Get
        If Required Then
          Return False
        Else
          Return True
        End If
      End Get
    End Property

    Public Overrides Sub OpenTemporary()
      ' Loads the temporary values into the model. Only Value is notified, so other bound
      ' properties keep showing what they showed before.
      _model.OpenTemporary()

      OnPropertyChanged("Value")
    End Sub

    Public Overrides Function CanSave() As Boolean
      ' A required slider counts as filled only when its value is not 0.
      If (Required) Then
        Return Value <> 0
      End If
      Return True
    End Function
  End Class

  Public Class TextBoxFieldViewModel
    Inherits BaseFieldViewModel

    Public Sub New(inModel As FieldBase, inMode As Mode, ByVal inParent As IFieldDeleted)
      MyBase.New(VelneZa.AdvancedEvaluation.FieldTypes.TextBox, inModel, inMode, inParent)
    End Sub

    Public Overrides Property Points As Long
      Get
        Return _model.Points
      End Get
      Set(value As Long)
        If (value < 0) Then
          value = 0
        End If
        _model.Points = value
        OnPropertyChanged("Points")
        OnPropertyChanged("MaximumReachablePoints")
      End Set
    End Property

    Public Overrides ReadOnly Property MaximumReachablePoints() As Long
      Get
        ' A text box is worth at most its Points, with no multiplier.
        Return Points
      End Get
    End Property

    Public Property Value As String
      Get
        Return DirectCast(_model, FieldTextBox).Value
      End Get
      Set(value As String)
        DirectCast(_model, FieldTextBox).Value = value
        OnPropertyChanged("Value")
      End Set
    End Property

    Public Overrides Sub OpenTemporary()
      _model.OpenTemporary()

      OnPropertyChanged("Value")
    End Sub

    Public Overrides Function CanSave() As Boolean
      If (Required) Then
        ' Required text must be non-null and non-empty; text of only spaces passes.
        If (String.IsNullOrEmpty(Value)) Then
          Return False
        End If
      End If
      Return True
    End Function
  End Class
End Namespace
