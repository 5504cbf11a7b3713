''' <summary>
''' Two exception types that only pass a message on to Exception; SessionExpiredException also keeps
''' one ISessionExpiredHandler in a shared field, which is set and read through the
''' SessionExpiredHandler property.
''' </summary>
Public Class CommunicationException
    Inherits Exception
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

End Class

Public Class SessionExpiredException
    Inherits Exception
    Public Interface ISessionExpiredHandler
        Function HandleSessionExpired() As Boolean
    End Interface

    Protected Shared g_sessionExpiredHandler As ISessionExpiredHandler
    Public Shared Property SessionExpiredHandler() As ISessionExpiredHandler
        Get
            Return g_sessionExpiredHandler
        End Get
        Set(ByVal value As ISessionExpiredHandler)
            g_sessionExpiredHandler = value
        End Set
    End Property

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

End Class
