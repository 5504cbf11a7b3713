' A slider field with a numeric value, a min/max range and a field type id fixed at construction.
' ValueChanged compares Value with the start value recorded by SetStartValue, and OpenTemporary
' replaces Value with TempValue.
Namespace AdvancedEvaluation.Models
    Public Class FieldSlider : Inherits FieldBase

        Private _fieldTypeId As Long = 0
        Public ReadOnly Property FieldTypeId As Long
            Get
                Return _fieldTypeId
            End Get
        End Property

        ' initial Value
        Private _startValue As Long = 0

        Public Property MinValue As Long = 0
        Public Property MaxValue As Long = 0
        Public Property Value As Long
        Public Property TempValue As Long = 0

        ''' <summary>
        ''' Both sides start at 0, so a new slider reports no change until Value or SetStartValue
        ''' alters one of them. Nothing in this class clamps Value to MinValue..MaxValue.
        ''' </summary>
        Public Overrides ReadOnly Property ValueChanged As Boolean
            Get
                Return Value <> _startValue
            End Get
        End Property

        Public Sub New(inId As Long, inName As String, inIsTemplate As Boolean, inFieldTypeId As Long, inMinVal As Long, inMaxVal As Long, inRequired As Boolean)
            MyBase.New(FieldTypes.Slider, inId, inName, inIsTemplate, inRequired)

            MinValue = inMinVal
            MaxValue = inMaxVal
            _fieldTypeId = inFieldTypeId
        End Sub

        Public Sub SetStartValue(val As Long)
            _startValue = val
            Value = val
        End Sub

        Public Overrides Sub OpenTemporary()
            Value = TempValue
        End Sub
    End Class

End Namespace
