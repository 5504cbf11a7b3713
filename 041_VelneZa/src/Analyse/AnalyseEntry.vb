Namespace Analyse
    Public Class AnalyseEntry
        Public Sub New()
        End Sub

        Public Property Id As Long

        Public Property Name As String

        Public Property Count As Long
        Public Property MaxCount As Long

        ''' <summary>
        ''' Sums Count over Years on every call and gives 0 for an empty list. The Count property is
        ''' set separately and is not derived from this sum.
        ''' </summary>
        Public Function GetCountFromYears() As Long
            Return Aggregate year In Me.Years Into Sum(year.Count)
        End Function

        Public Property Years As New List(Of YearEntry)

        Public Class YearEntry
            Public Property Year As Long
            Public Property Count As Long
        End Class
    End Class
End Namespace
