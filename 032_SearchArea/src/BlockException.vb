''' <summary>
''' An exception that wraps an inner exception and records which search block raised it.
''' </summary>
Public Class BlockException
	Inherits Exception

	Public ErrorBlock As BaseSearchBlock

	Public Sub New(ByVal message As String, ByVal errorBlock As BaseSearchBlock, ByVal ex As Exception)
		MyBase.New(message, ex)
		Me.ErrorBlock = errorBlock
	End Sub

End Class
