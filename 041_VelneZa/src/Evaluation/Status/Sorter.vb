' Provides a Comparer that orders Status.Model objects by Value, ascending, for use by sorting
' methods.
Namespace Evaluation.Status
    Public Class Sorter
        Class k
            Inherits System.Collections.Generic.Comparer(Of Status.Model)
            Public Overloads Overrides Function Compare(x As Model, y As Model) As Integer
                Return x.Value.CompareTo(y.Value)
            End Function
        End Class
    End Class
End Namespace
