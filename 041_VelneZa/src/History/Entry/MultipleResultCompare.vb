' History entry for EntryType.MultipleResultCompare whose display name is chosen once, at
' construction, from the result id.
Namespace History.Entry
  Public Class MultipleResultCompare
    Inherits Base
    Sub New(inId As Long, inPrjId As Long, inTaskId As Long, inProcId As Long, inIdx As Long, inText As String, inRstId As Long, inDocCnt As Long, inMemCnt As Long, inFamCnt As Long, inCrTme As DateTime, inFtTerms As String, inTextChanged As Boolean)
      MyBase.New(inId, inPrjId, inTaskId, inProcId, EntryType.MultipleResultCompare, inIdx, inText, inRstId, inDocCnt, inMemCnt, inFamCnt, inCrTme, inFtTerms, inTextChanged)

      ' Id 0 uses localisation entry 1646 without colons; any other id, e.g. 17, shows the entry
      ' text.
      If Not (inRstId <> 0) Then
        strDisplayName_Portable = LngSelect.LocalisationDb.GetLng(1646).Replace(":", "")
      Else
        strDisplayName_Portable = inText
      End If
    End Sub
  End Class
End Namespace
