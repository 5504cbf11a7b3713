' Contract for the search history that the host hands to SearchArea_Itf.SearchHistory, which
' stores it in MeGlob.Glob. The history shows, closes and refreshes its view, and adds one entry
' per search, comparison or result set from its condition string, returning that entry so the
' caller can later update it or mark it failed with SetError. Entries and search objects can be
' found again by history id, name or result set id.
Imports IxsaLix.Types.Search

Public Interface ISearchHistory
    Sub Show()
    Sub Close()
    Sub Update()
    Sub UpdateEty(ByVal ety As VelneZa.History.Entry.Base)
    Sub SetError(ByVal ety As VelneZa.History.Entry.Base, ByVal errMsg As String)
    Function AddPatNumSearch(ByVal cond As String) As VelneZa.History.Entry.PatNoSearch
    Function AddSearch(ByVal cond As String) As VelneZa.History.Entry.Base
    Function INV_AddSearch(ByVal cond As String) As VelneZa.History.Entry.Search
    Function AddResultSet(ByVal rstId As Long, ByVal rstName As String) As VelneZa.History.Entry.ResultSet
    Function AddCitationSearch(ByVal cond As String) As VelneZa.History.Entry.CitationSearch
    Function AddCleverSearch(ByVal cond As String) As VelneZa.History.Entry.CleverSearch
    Function AddResultCompare(ByVal cond As String) As VelneZa.History.Entry.ResultCompare
    Function AddMultipleResultCompare(ByVal cond As String) As VelneZa.History.Entry.MultipleResultCompare
    Function GetEntryNameFromResultSet(ByVal rstId As Long) As String
    Function GetSearchObject(ByVal shId As Long) As IxsaLix.Types.Search.Object
    Function GetEntryFromShId(ByVal shId As Long) As VelneZa.History.Entry.Base
    Function GetEntryFromName(ByVal name As String) As VelneZa.History.Entry.Base
End Interface
