Namespace Exceptions
''' <summary>
''' This class defines an exception to use when a NullRefernceException occurs.
''' </summary>
Public Class SipNullReferenceException
    Inherits Exception

#Region " New() "
    ''' <summary>
    ''' Creates a instance of the defaut exception using default parameters.
    ''' </summary>
    Public Sub New()
        ' Default text used when no message is given.
        MyBase.New("OBJECT NOT SET (NULL)")
    End Sub

    ''' <summary>
    ''' Creates an instance of the exception with a custom message.
    ''' </summary>
    ''' <param name="msg">The message you want to be shown when the exception happens.</param>
    Public Sub New(ByVal msg As String)
        ' Use this when the caller can name the missing object.
        MyBase.New(msg)
    End Sub
#End Region

End Class

End Namespace
