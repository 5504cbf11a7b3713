' History entry for EntryType.PatNumSearch; its display name is localisation entry 2293 with "
' Nummer:" replaced by "nummer", e.g. "Abc Nummer:" becomes "Abcnummer", and text without it is
' kept unchanged.
Namespace History.Entry
  Public Class PatNoSearch
    Inherits Base
    Sub New(inId As Long, inPrjId As Long, inTaskId As Long, inProcId As Long, inIdx As Long, inText As String, inRstId As Long, inDocCnt As Long, inMemCnt As Long, inFamCnt As Long, inCrTme As DateTime, inFtTerms As String, inTextChanged As Boolean)
      MyBase.New(inId, inPrjId, inTaskId, inProcId, EntryType.PatNumSearch, inIdx, inText, inRstId, inDocCnt, inMemCnt, inFamCnt, inCrTme, inFtTerms, inTextChanged)
      strDisplayName_Portable = LngSelect.LocalisationDb.GetLng(2293).Replace(" Nummer:", "nummer")
    End Sub
  End Class
End Namespace
