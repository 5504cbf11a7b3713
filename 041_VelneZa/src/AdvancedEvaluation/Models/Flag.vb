' Holds one flag of an evaluation: a start value, an end value and a mapped status id, each zero
' until set.
Namespace AdvancedEvaluation.Models
    Public Class Flag
        Private _id As Long

        Sub New(inId As Long)
            _id = inId
        End Sub

        ReadOnly Property Id() As Long
            Get
                Return _id
            End Get
        End Property

        Public Property StartValue() As Long = 0

        Public Property EndValue() As Long = 0

        Public Property MappedStatusId As Integer = 0
    End Class
End Namespace
