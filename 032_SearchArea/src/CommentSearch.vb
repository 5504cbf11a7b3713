''' <summary>
''' Emits a comment-text criterion: a cmt break and a netcmt column whose txt attribute holds Text,
''' with no full-family attribute.
''' </summary>
Public Class CommentSearch
  Inherits SearchBase

  Public Text As String

  Public Overrides Sub GetInavXML(ByVal searchXml As InavXMLCreator)
    searchXml.AddBrk("cmt")
    searchXml.AddCol("netcmt")
    searchXml.AddColAttribute("txt", Text)
  End Sub

  Public Overrides ReadOnly Property SearchName() As String
    Get
      Return "CommentSearch"
    End Get
  End Property

End Class
