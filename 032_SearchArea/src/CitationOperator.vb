''' <summary>
''' Holds another SearchBase and an options string, and answers True to IsFunction. It produces no
''' XML of its own, because GetInavXML always throws InvalidOperationException. Its content can be
''' reached only through the Search and Options properties.
''' </summary>
Public Class CitationOperator
  Inherits SearchBase

  Private _Options As String

  Private _Search As SearchBase
  Public Property Options() As String
    Get
      Return _Options
    End Get
    Set(ByVal value As String)
      _Options = value
    End Set
  End Property

  Public Property Search() As SearchBase
    Get
      Return _Search
    End Get
    Set(ByVal value As SearchBase)
      _Search = value
    End Set
  End Property

  Public Overrides Sub GetInavXML(ByVal searchXml As InavXMLCreator)
    Throw New System.InvalidOperationException("This operator cant create XML")
  End Sub

  Public Overrides ReadOnly Property SearchName() As String
    Get
      Return "CitationOperator"
    End Get
  End Property

  Public Overrides Function IsFunction() As Boolean
    Return True
  End Function

End Class
