''' <summary>
''' Wraps another search in Search. It reports itself as an operator and throws from GetInavXML, so
''' it cannot be turned into XML directly.
''' </summary>
Public Class IsolatedSearch
    Inherits SearchBase

    Public Search As SearchBase

    Public Overrides ReadOnly Property SearchName As String
        Get
            Return "Isolated"
        End Get
    End Property

    Public Overrides Function IsOperator() As Boolean
        Return True
    End Function

    Public Overrides Sub GetInavXML(searchXml As InavXMLCreator)
        Throw New InvalidOperationException
    End Sub

    Public Sub New(s As SearchBase)
        Me.Search = s
    End Sub
End Class
