Namespace Exceptions
''' <summary>
''' The class defines an exception to use when the object is not (yet) initialized.
''' </summary>
''' <remarks>
''' For example throw this in your class when a method is called before the object is initialized.
''' </remarks>
Public Class SipNotInitializedException
    Inherits Exception

#Region " New() "
    ''' <summary>
    ''' Creates a instance of the defaut exception using default parameters.
    ''' </summary>
    Public Sub New()
        ' Default text used when no message is given.
        MyBase.New("SUB INIT WAS NOT CALLED | YOU MUST CALL SUB INIT FIRST")
    End Sub

    ''' <summary>
    ''' Creates an instance of the exception with a custom message.
    ''' </summary>
    ''' <param name="msg">The message you want to be shown when the exception happens.</param>
    Public Sub New(ByVal msg As String)
        ' Use this when the caller can say what was not initialized.
        MyBase.New(msg)
    End Sub
#End Region

End Class
End Namespace
