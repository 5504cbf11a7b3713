''' <summary>
''' Writes one search step into the given InavXMLCreator: a break and a column, both named
''' addfldpub, carrying the full-family flag, the selected field id list and the search text.
''' </summary>
Public Class AddFieldSearch
  Inherits SearchBase

  Public selectedFieldLst As New List(Of Integer)
  Public Text As String

  Public Overrides Sub GetInavXML(ByVal searchXml As InavXMLCreator)
    searchXml.AddBrk("addfldpub")
    searchXml.AddCol("addfldpub", 0, 1)
    searchXml.AddColAttribute("wholefam", FullFamily)
    searchXml.AddColAttribute("fldlst", selectedFieldLst)
    searchXml.AddColAttribute("txt", Text)
  End Sub

  Public Overrides ReadOnly Property SearchName() As String
    Get
      Return "AddFieldSearch"
    End Get
  End Property

End Class
