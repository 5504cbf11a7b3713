''' <summary>
''' Emits a country criterion: a cc break and a cc column carrying the country id list and the
''' full-family flag.
''' </summary>
Public Class CountrySearch
  Inherits SearchBase

  Public ccList As New List(Of Integer)

  Public Overrides Sub GetInavXML(ByVal searchXml As InavXMLCreator)
    searchXml.AddBrk("cc")
    searchXml.AddCol("cc", 0, 8)
    searchXml.AddColAttribute("cclst", ccList)
    searchXml.AddColAttribute("wholefam", FullFamily)
  End Sub

  Public Overrides ReadOnly Property SearchName() As String
    Get
      Return "CountrySearch"
    End Get
  End Property

End Class
