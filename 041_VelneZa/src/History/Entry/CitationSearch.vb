' History entry made by Base.Create for EntryType.CitationSearch; its constructor fixes that type
' and takes the display name from localisation entry 978 unchanged, leaving the tooltip as Base
' set it.
Namespace History.Entry
  Public Class CitationSearch
    Inherits Base
    Sub New(inId As Long, inPrjId As Long, inTaskId As Long, inProcId As Long, inIdx As Long, inText As String, inRstId As Long, inDocCnt As Long, inMemCnt As Long, inFamCnt As Long, inCrTme As DateTime, inFtTerms As String, inTextChanged As Boolean)
      MyBase.New(inId, inPrjId, inTaskId, inProcId, EntryType.CitationSearch, inIdx, inText, inRstId, inDocCnt, inMemCnt, inFamCnt, inCrTme, inFtTerms, inTextChanged)
      strDisplayName_Portable = LngSelect.LocalisationDb.GetLng(978)
    End Sub
  End Class
End Namespace
