Namespace Types
''' <summary>
''' The constructors of User: empty, or with id and name (as 041 and 029 create users).
''' </summary>
Partial Public Class User
    Public Sub New()
    End Sub

    Public Sub New(ByVal _Id As Long, ByVal _Name As String)
        MyBase.New(_Id, _Name)
    End Sub
End Class
End Namespace
