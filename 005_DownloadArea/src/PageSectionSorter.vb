''' <summary>
''' Orders page sections by ascending start page when section lists are sorted.
''' </summary>
Public Class PageSectionSorter
    Inherits Comparer(Of PageSection)

    Public Overrides Function Compare(ByVal x As PageSection, ByVal y As PageSection) As Integer
        Return x.Start.CompareTo(y.Start)
    End Function

End Class
