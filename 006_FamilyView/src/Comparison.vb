Namespace Comparison

    ''' <summary>
    ''' Orders families by the DocId of their representative document, ascending; families without
    ''' a representative (0) come first.
    ''' </summary>
    Public Class FamilyComparerDocId
        Implements IComparer(Of Family)

        Public Function Compare(ByVal x As Family, ByVal y As Family) As Integer Implements IComparer(Of Family).Compare
            Return x.RepraesentDocId.CompareTo(y.RepraesentDocId)
        End Function
    End Class

End Namespace
