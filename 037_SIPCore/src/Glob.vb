''' <summary>
''' What the host hands to this library at start: the search area (032's SearchArea_Itf, set by 005's
''' SearchManager), used to turn a saved search into report text.
''' </summary>
Public Module Glob
    Public SearchArea As ISearchAreaITF = Nothing

    Public Interface ISearchAreaITF
        Sub Init()
        Sub AddIPCSearch(ByVal ipcLst() As IPCSelect.IPCItem)
        Sub AddIPCSearch(ByVal ipcLst() As IPCSelect.IPCItem, ByVal eclaChk As Boolean, ByVal cpcChk As Boolean, ByVal icoChk As Boolean, ByVal ipcChk As Boolean, ByVal smrtChk As Boolean)
        Sub AddInvSearch(ByVal invLst As Dictionary(Of Integer, String))
        Function GetSearchObjectFromFile(ByVal inPath As String) As IxsaLix.Types.Search.Object
        Sub SetSObjValid(ByRef sObj As IxsaLix.Types.Search.Object)
        Function SearchToText(ByVal inCond As String, ByVal makeShort As Boolean) As String
        Sub SaveSearch(ByRef sObj As IxsaLix.Types.Search.Object)
        Sub SelectAdvSearch()
        Function CreateSearchReport(ByVal sObj As IxsaLix.Types.Search.Object) As String
    End Interface
End Module
