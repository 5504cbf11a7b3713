' History entry for EntryType.ResultCompare; its display name is localisation entry 2379 with
' every colon removed, e.g. "Abc:" becomes "Abc", whatever the entry's text or result id.
Namespace History.Entry
  Public Class ResultCompare
    Inherits Base
    Sub New(inId As Long, inPrjId As Long, inTaskId As Long, inProcId As Long, inIdx As Long, inText As String, inRstId As Long, inDocCnt As Long, inMemCnt As Long, inFamCnt As Long, inCrTme As DateTime, inFtTerms As String, inTextChanged As Boolean)
      MyBase.New(inId, inPrjId, inTaskId, inProcId, EntryType.ResultCompare, inIdx, inText, inRstId, inDocCnt, inMemCnt, inFamCnt, inCrTme, inFtTerms, inTextChanged)
      strDisplayName_Portable = LngSelect.LocalisationDb.GetLng(2379).Replace(":", "")
    End Sub
  End Class
End Namespace
