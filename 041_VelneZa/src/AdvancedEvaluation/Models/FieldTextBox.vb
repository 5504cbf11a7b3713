' A free-text field that records its loaded text through SetStartValue so ValueChanged can detect
' edits, and that can put a temporary text in place through OpenTemporary.
Namespace AdvancedEvaluation.Models
    Public Class FieldTextBox : Inherits FieldBase

        ' initial Value
        Private _startValue As String = ""

        Dim _fieldTypeId As Long = 0

        Public Sub New(inId As Long, inName As String, inIsTemplate As Boolean, inFieldTypeId As Long, inRequired As Boolean)
            MyBase.New(FieldTypes.TextBox, inId, inName, inIsTemplate, inRequired)
            TempValue = ""
            _fieldTypeId = inFieldTypeId
        End Sub

        Public Property Value As String
        Public Property TempValue As String

        ''' <summary>
        ''' Value starts as Nothing and _startValue as "". VB string comparison treats Nothing as
        ''' empty, so a new field reports no change. OpenTemporary with TempValue never set writes
        ''' "" and still reports no change.
        ''' </summary>
        Public Overrides ReadOnly Property ValueChanged As Boolean
            Get
                Return Value <> _startValue
            End Get
        End Property

        Public ReadOnly Property FieldTypeId As Long
            Get
                Return _fieldTypeId
            End Get
        End Property

        Public Sub SetStartValue(txt As String)
            _startValue = txt
            Value = txt
        End Sub

        Public Overrides Sub OpenTemporary()
            Value = TempValue
        End Sub
    End Class
End Namespace
