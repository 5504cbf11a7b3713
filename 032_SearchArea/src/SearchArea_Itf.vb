Imports System.Windows.Forms.Control
Imports LngSelect.Strings
Imports Common.Types
Imports Common.Types.Search

''' <summary>
''' Entry point the host uses to drive the search dialog. Every call works on
''' SearchAreaDialog.Default, the one shared dialog instance.
''' </summary>
Public Class SearchArea_Itf
    Implements SIP.Core.Glob.ISearchAreaITF

    ''' <summary>
    ''' This becomes True only after Init has run to the end.
    ''' </summary>
    Public m_bInitDone As Boolean = False

    Public Sub Init() Implements SIP.Core.Glob.ISearchAreaITF.Init
        Common.Diagnostics.Log.Write("SearchArea::Init start")
        ' Calling Init again replaces the saved search list with a new one.
        Glob3.SearchList = New SavedSearchList

        Common.Diagnostics.Log.Write("SearchArea::Init done")
        LngSelect.LocalisationDb.GetLng(0L)
        m_bInitDone = True
    End Sub

    Public Sub AddIPCSearch(ByVal ipcLst() As IPCSelect.IPCItem) Implements SIP.Core.Glob.ISearchAreaITF.AddIPCSearch
        ' The advanced search tab is selected before the block is added, so the new block appears
        ' on the visible tab.
        SelectAdvSearch()
        SearchAreaDialog.Default.AddIPCBlock(ipcLst)
    End Sub

    Public Sub AddIPCSearch(ByVal ipcLst() As IPCSelect.IPCItem, ByVal eclaChk As Boolean, ByVal cpcChk As Boolean, ByVal icoChk As Boolean, ByVal ipcChk As Boolean, ByVal smrtChk As Boolean) Implements SIP.Core.Glob.ISearchAreaITF.AddIPCSearch
        SelectAdvSearch()
        SearchAreaDialog.Default.AddIPCBlock(ipcLst, eclaChk, cpcChk, icoChk, ipcChk, smrtChk)
    End Sub

    Public Sub AddAppSearch(ByVal appLst As Generic.Dictionary(Of Integer, String), ByVal inAssType As SBApplicant.AppSearchType) Implements SIP.Core.Glob.ISearchAreaITF.AddAppSearch
        SelectAdvSearch()
        ' True marks the entries as applicants. AddInvSearch passes False for inventors.
        SearchAreaDialog.Default.AddAppInvBlock(appLst, True, inAssType)
    End Sub

    Public Sub AddInvSearch(ByVal invLst As Generic.Dictionary(Of Integer, String)) Implements SIP.Core.Glob.ISearchAreaITF.AddInvSearch
        SelectAdvSearch()
        SearchAreaDialog.Default.AddAppInvBlock(invLst, False)
    End Sub

    Public Function GetSearchObjectFromFile(ByVal inPath As String) As Search.Object Implements SIP.Core.Glob.ISearchAreaITF.GetSearchObjectFromFile
        Return SearchIO.SearchObjectFromFile(inPath)
    End Function

    ''' <summary>
    ''' The object is passed ByRef, so the callee may replace the caller's reference.
    ''' </summary>
    Public Sub SetSObjValid(ByRef sObj As Search.Object) Implements SIP.Core.Glob.ISearchAreaITF.SetSObjValid
        SearchIO.SetSearchObjectValid(sObj)
    End Sub

    Public Function SearchToText(ByVal inCond As String, ByVal makeShort As Boolean) As String Implements SIP.Core.Glob.ISearchAreaITF.SearchToText
        Return SearchFieldParser.FieldToText(inCond, makeShort)
    End Function

    ''' <summary>
    ''' the search history is included in searcharea because of direct access to searches
    ''' </summary>
    Public WriteOnly Property SearchHistory() As ISearchHistory
        Set(ByVal value As ISearchHistory)
            Glob3.SearchHistory = value
        End Set
    End Property

    ''' <summary>
    ''' server tree blocks are used in searcharea
    ''' </summary>
    Public WriteOnly Property ServerTreeList() As SIPServerTreeWPF.ServerTree_Itf
        Set(ByVal value As SIPServerTreeWPF.ServerTree_Itf)
            Glob3.ServerTreeList = value
        End Set
    End Property

    ''' <summary>
    ''' This has no Implements clause, so it is reachable only through this class and not through
    ''' ISearchAreaITF.
    ''' </summary>
    Public ReadOnly Property Visible() As Boolean
        Get
            Return SearchAreaDialog.Default.Visible
        End Get
    End Property

    ''' <summary>
    ''' The object is passed ByRef, so the save may replace the caller's reference.
    ''' </summary>
    Public Sub SaveSearch(ByRef sObj As Search.Object) Implements SIP.Core.Glob.ISearchAreaITF.SaveSearch
        SearchIO.Save(sObj)
    End Sub

    Public Sub SelectAdvSearch() Implements SIP.Core.Glob.ISearchAreaITF.SelectAdvSearch
        SearchAreaDialog.Default.tabCtrlSearch.SelectedTab = SearchAreaDialog.Default.tabAdvSearch
    End Sub

    Public Function CreateSearchReport(ByVal sObj As Search.Object) As String Implements SIP.Core.Glob.ISearchAreaITF.CreateSearchReport
        Return ContFinal.CreateSearchReport(sObj)
    End Function

End Class
