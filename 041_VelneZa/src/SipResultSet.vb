''' <summary>
''' Identifies one server result table by id, with an optional name and row count; the name defaults
''' to empty and the count to zero.
''' </summary>
Public Class SipResultSet
  Public Name As String = ""
  Public Id As Long = 0
  Public Count As Long = 0

  Public Sub New(inId As Long)
    Id = inId
  End Sub

  Public Sub New(inId As Long, inName As String)
    Id = inId
    Name = inName
  End Sub

  Public Sub New(inId As Long, inCount As Long)
    Id = inId
    Count = inCount
  End Sub

  Public Sub New(inId As Long, inName As String, inCount As Long)
    Id = inId
    Name = inName
    Count = inCount
  End Sub

End Class
