Namespace Types
''' <summary>
''' A saved result list of the server. Key is its server key, the same value as Id.
''' </summary>
Public Class TypeResult
    Inherits KeyNameType

    Public lModSvr As DateTime
    Public owner As String = ""
    Public count As Long
    Public pms As Long
    Public obs As Boolean
    Public createUser As Long

    Public Sub New()
    End Sub

    Public Sub New(ByVal _Id As Long, ByVal _Name As String)
        MyBase.New(_Id, _Name)
    End Sub

    Public Property Key As Long
        Get
            Return Id
        End Get
        Set(ByVal value As Long)
            Id = value
        End Set
    End Property
End Class
End Namespace
