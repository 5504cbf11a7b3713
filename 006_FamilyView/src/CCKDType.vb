''' <summary>
''' One country of the selection assistant (SetToTopForm): how many documents of the families it
''' has, and which kinds of publication can still be moved to the priority list (all three at
''' first; moving a kind clears its flag, removing it from the list sets it again).
''' </summary>
Public Class CCKDType
    Public CC As String = ""
    Public CCCount As Integer
    Public AppPublication As Boolean = True
    Public Grant As Boolean = True
    Public Utility As Boolean = True
End Class

''' <summary>
''' Orders the countries by their number of documents, most first; equal counts by country code.
''' </summary>
Public Class CCKDTypeSorting
    Implements IComparer(Of CCKDType)

    Public Function Compare(ByVal x As CCKDType, ByVal y As CCKDType) As Integer Implements IComparer(Of CCKDType).Compare
        Dim res As Integer = y.CCCount.CompareTo(x.CCCount)
        If res = 0 Then res = String.Compare(x.CC, y.CC, StringComparison.OrdinalIgnoreCase)
        Return res
    End Function
End Class
