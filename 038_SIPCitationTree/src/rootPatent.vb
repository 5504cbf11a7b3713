''' <summary>
''' Plain field container for the starting document; unlike the citation records, docid is numeric.
''' </summary>
Public Class RootPatent
    Public famid As Long
    Public docid As Long
    Public memid As Long
    Public title As String = ""
    Public filed As Date
    Public cc As String
    Public docno As String
    Public kd As String
    Public ass As String
    Public rs As String
    Public status As Int64 = 0
End Class
