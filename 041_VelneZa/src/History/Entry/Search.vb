' History entry for EntryType.Search; its display name is localisation entry 305 with each
' "Suchen" replaced by "Suche", so text without that word stays as it is.
Namespace History.Entry
  Public Class Search
    Inherits Base
    Sub New(inId As Long, inPrjId As Long, inTaskId As Long, inProcId As Long, inIdx As Long, inText As String, inRstId As Long, inDocCnt As Long, inMemCnt As Long, inFamCnt As Long, inCrTme As DateTime, inFtTerms As String, inTextChanged As Boolean)
      MyBase.New(inId, inPrjId, inTaskId, inProcId, EntryType.Search, inIdx, inText, inRstId, inDocCnt, inMemCnt, inFamCnt, inCrTme, inFtTerms, inTextChanged)
      strDisplayName_Portable = LngSelect.LocalisationDb.GetLng(305).Replace("Suchen", "Suche")
    End Sub
  End Class
End Namespace
