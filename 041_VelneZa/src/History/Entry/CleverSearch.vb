' History entry made by Base.Create for EntryType.CleverSearch; the constructor only fixes that
' type and assigns no display name, so the one Base set stays.
Namespace History.Entry
  Public Class CleverSearch
    Inherits Base
    Sub New(inId As Long, inPrjId As Long, inTaskId As Long, inProcId As Long, inIdx As Long, inText As String, inRstId As Long, inDocCnt As Long, inMemCnt As Long, inFamCnt As Long, inCrTme As DateTime, inFtTerms As String, inTextChanged As Boolean)
      MyBase.New(inId, inPrjId, inTaskId, inProcId, EntryType.CleverSearch, inIdx, inText, inRstId, inDocCnt, inMemCnt, inFamCnt, inCrTme, inFtTerms, inTextChanged)
    End Sub
  End Class
End Namespace
