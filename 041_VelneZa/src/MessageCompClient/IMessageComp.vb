' Interface for running numbered server processes with XML input; IMessageCompWcf extends it with
' a symmetric session string getter.
Imports Common

Namespace MessageCompClient
	Public Interface IMessageComp
		Property UserId As Int32
		Property RequestReturnState As Integer

		Function ExecuteProcess(ByVal procNo As Int32, ByVal inXML As String) As MessageCompResponse

	End Interface

	Public Interface IMessageCompWcf
		Inherits IMessageComp

		Function GetSymmetricSessionString() As String


	End Interface
End Namespace
