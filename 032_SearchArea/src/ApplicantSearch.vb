''' <summary>
''' Emits one applicant-list criterion. The break is always ass, the column name is picked from
''' Type, and the column carries the id list and the full-family flag. Type is 0 until assigned,
''' because the enum starts at 1, so an untouched instance throws InvalidOperationException instead
''' of emitting a column.
''' </summary>
Public Class ApplicantSearch
  Inherits SearchBase

  Public Type As ApplicantSearchType
  Public lst As New List(Of Integer)

  Public Overrides Sub GetInavXML(ByVal searchXML As InavXMLCreator)
    searchXML.AddBrk("ass")
    Dim t As String = "asslst"
    If Type = ApplicantSearchType.epo Then
      t = "asslst"
    ElseIf Type = ApplicantSearchType.original Then
      t = "asslstorg"
    ElseIf Type = ApplicantSearchType.sipStd Then
      t = "sipass2"
    ElseIf Type = ApplicantSearchType.assGrp Then
      t = "uagl"
    Else
      Throw New System.InvalidOperationException
    End If
    searchXML.AddCol(t, 0, 8)
    searchXML.AddColAttribute("asslst", lst)
    searchXML.AddColAttribute("wholefam", FullFamily)
  End Sub

  Public Overrides ReadOnly Property SearchName() As String
    Get
      Return "ApplicantSearch"
    End Get
  End Property

  Public Enum ApplicantSearchType
    epo = 1
    original
    sipStd
    assGrp
  End Enum
End Class
