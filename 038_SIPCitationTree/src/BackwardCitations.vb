''' <summary>
''' Plain field container for one backward-citation entry: identifiers, title, filing date, string
''' fields, status defaulting to zero, assignee defaulting to "noAss", and five disable flags.
''' </summary>
Public Class BackwardCitations
    Public disableCountry As Boolean
    Public disableAssignee As Boolean
    Public disableYear As Boolean
    Public disableStatus As Boolean
    Public disableRs As Boolean
    Public famid As Long
    Public docId As String
    Public memid As Long
    Public title As String = ""
    Public filed As Date
    Public cc As String
    Public docno As String
    Public kd As String
    Public rs As String
    Public status As Int64 = 0
    Public ass As String = "noAss"
End Class
