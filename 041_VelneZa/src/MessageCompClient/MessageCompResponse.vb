' Plain holder for a returned numeric id and a returned string.
Namespace MessageCompClient
Public Class MessageCompResponse
    Public ReturnId As Int64
    Public ReturnStr As String
End Class
End Namespace
