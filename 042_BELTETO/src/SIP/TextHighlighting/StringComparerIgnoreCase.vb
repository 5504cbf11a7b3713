' Compares strings by their ToLower forms and hashes that same form, so keys differing only in
' letter case match and share a bucket.
Namespace SIP.TextHighlighting
Public Class StringComparerIgnoreCase
    Implements IEqualityComparer(Of String)

    Public Overloads Function Equals(ByVal x As String, ByVal y As String) As Boolean Implements System.Collections.Generic.IEqualityComparer(Of String).Equals
        ' Nothing for either argument throws, since ToLower is called on it.
        Return x.ToLower() = y.ToLower()
    End Function

    Public Overloads Function GetHashCode(ByVal obj As String) As Integer Implements System.Collections.Generic.IEqualityComparer(Of String).GetHashCode
        Return obj.ToLower().GetHashCode()
    End Function
End Class
End Namespace
