Namespace Exceptions
''' <summary>
''' This exception should be thrown when the data set by the user is not valid.
''' </summary>
Public Class SipInvalidDataException
    Inherits Exception

#Region " New() "
    ''' <summary>
    ''' Creates a instance of the defaut exception using default parameters.
    ''' </summary>
    Public Sub New()
        ' Default text used when no message is given.
        MyBase.New("INVALID DATA SET OR DATA NOT SET")
    End Sub

    ''' <summary>
    ''' Creates an instance of the exception with a custom message.
    ''' </summary>
    ''' <param name="msg">The message you want to be shown when the exception happens.</param>
    Public Sub New(ByVal msg As String)
        ' Use this when the caller can say which value is invalid.
        MyBase.New(msg)
    End Sub
#End Region
End Class
End Namespace
