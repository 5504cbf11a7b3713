' Exception for a missing permission, derived from ApplicationException and passing message and
' inner exception through to its base constructors.
Namespace Exceptions
Public Class SipNoPermissionException
    Inherits System.ApplicationException

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    Public Sub New(ByVal message As String, ByVal inner As System.Exception)
        MyBase.New(message, inner)
    End Sub

End Class
End Namespace
