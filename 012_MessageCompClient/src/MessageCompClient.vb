''' <summary>
''' Contract for running a numbered process on XML input; the WCF variant also exposes its session
''' string.
''' </summary>
Public Interface IMessageComp
    Property UserId() As Integer
    Function ExecuteProcess(ByVal procNo As Integer, ByVal inXML As String) As MessageCompResponse
End Interface

Public Interface IMessageCompWcf
    Inherits IMessageComp

    Function GetSymmetricSessionString() As String
End Interface
