''' <summary>
''' Orders FulltextValue instances by their Language display text, ascending, so a sorted list
''' follows the shown names rather than the codes.
''' </summary>
Public Class FulltextValueComparer
    Implements IComparer(Of FulltextValue)
#Region " IComparer<FulltextValue> Members "
    Public Function Compare(ByVal x As FulltextValue, ByVal y As FulltextValue) As Integer Implements IComparer(Of FulltextValue).Compare
        If x.Language > y.Language Then
            Return 1
        End If
        If y.Language > x.Language Then
            Return -1
        End If
        Return 0
    End Function
#End Region
End Class
