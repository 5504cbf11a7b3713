''' <summary>
''' Emits a free-text applicant criterion under one ass break and adds one column for each flag set
''' in Type. Every column carries the same text and full-family flag.
''' </summary>
Public Class ApplicantTextSearch
  Inherits SearchBase

  ''' <summary>
  ''' The values are powers of two so they can be combined. Type = epo Or inpadoc (5) yields columns
  ''' ass then assinp. Type 0 yields the break with no column at all.
  ''' </summary>
  <Flags()> _
  Public Enum ApplicantTextSearchType
    epo = 1
    original = 2
    inpadoc = 4
  End Enum
  Public Type As ApplicantTextSearchType
  Public Text As String

  Public Overrides Sub GetInavXML(ByVal searchXml As InavXMLCreator)
    searchXml.AddBrk("ass")
    If ((Type And ApplicantTextSearchType.epo) = ApplicantTextSearchType.epo) Then
      searchXml.AddCol("ass")
      searchXml.AddColAttribute("text", Text)
      searchXml.AddColAttribute("wholefam", FullFamily)
    End If
    If ((Type And ApplicantTextSearchType.original) = ApplicantTextSearchType.original) Then
      searchXml.AddCol("assorg")
      searchXml.AddColAttribute("text", Text)
      searchXml.AddColAttribute("wholefam", FullFamily)
    End If
    If ((Type And ApplicantTextSearchType.inpadoc) = ApplicantTextSearchType.inpadoc) Then
      searchXml.AddCol("assinp")
      searchXml.AddColAttribute("text", Text)
      searchXml.AddColAttribute("wholefam", FullFamily)
    End If
  End Sub

  Public Overrides ReadOnly Property SearchName() As String
    Get
      Return "ApplicantTextSearch"
    End Get
  End Property

End Class
