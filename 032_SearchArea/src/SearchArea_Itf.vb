' Lets the host drive the search area through SIP.Core.Glob.ISearchAreaITF. Init has to run before
' the dialog is used: it fills MeGlob.Glob with the logged-in user, licences, database paths and
' result lists, and creates the local search database file when it is absent. The IPC, applicant
' and inventor search calls switch the dialog to its advanced tab and hand their lists to its
' search manager as a new block. File loading, validation, text conversion, saving and reports are
' passed on to SearchIO, SearchFieldParser and ContFinal. The two write-only properties take the
' history and server tree that the blocks later read from MeGlob.Glob.
Imports System.Windows.Forms.Control
Imports LngSelect.Strings
Imports IxsaLix.Types
Imports IxsaLix.Types.Search

Public Class SearchArea_Itf
    Implements SIP.Core.Glob.ISearchAreaITF

    ''' <summary>
    ''' Set only as the last step of Init, so it stays False if any earlier step throws.
    ''' </summary>
    Public m_bInitDone As Boolean = False

    Public Sub Init() Implements SIP.Core.Glob.ISearchAreaITF.Init
        Common.Diagnostics.Log.Write("SearchArea::Init start")
        ' The dialog and its blocks read the logged-in user, the local search database and the
        ' result lists from MeGlob.Glob; the "..." buttons pick result lists through
        ' DownloadAreaFormResultSet.
        MeGlob.Glob.User = GetActiveUser()
        ' Licences are taken from the user stored on the line above, so that assignment must come
        ' first.
        IxsaLix.LicenceInfo.SetLicenses(MeGlob.Glob.User)
        MeGlob.Glob.SearchDbPath = INavOptions.ExtendedInterface.Default.SearchDbPath
        ' The local search database starts empty; DBSearchNEW adds its tables on first use.
        If Not IO.File.Exists(MeGlob.Glob.SearchDbPath) Then
            ' CreateDirectory does nothing when the folder already exists. The connector is closed
            ' only when CreateDb reports success.
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(MeGlob.Glob.SearchDbPath))
            Dim db As New Common.Data.Database.Connector With {.UseOpenedConnections = False}
            If db.CreateDb(MeGlob.Glob.SearchDbPath) Then db.Close()
        End If
        MeGlob.Glob.INavOpenPath = INavOptions.ExtendedInterface.Default.LastInavDbPath
        MeGlob.Glob.ResultSet = VelneZa.ResultSet.ResultSetList.Default
        ' The overview form is created once and kept across later Init calls, while the
        ' saved-search list is replaced on every call.
        If DownloadAreaFormResultSet.g_DownloadAreaFormResultSet Is Nothing Then
            DownloadAreaFormResultSet.g_DownloadAreaFormResultSet = New FormResultSetOverview
        End If
        MeGlob.Glob.SearchList = New SavedSearchList

        Common.Diagnostics.Log.Write("SearchArea::Init done")
        LngSelect.LocalisationDb.GetLng(0L)
        m_bInitDone = True
    End Sub

    ''' <summary>
    ''' The user of the login (VelneZa) in the form the search area keeps.
    ''' </summary>
    Private Shared Function GetActiveUser() As IxsaLix.Types.User
        Dim act As VelneZa.User.Model = VelneZa.User.Login.ActiveUser
        Dim usr As New IxsaLix.Types.User(act.Id, act.Name)
        usr.PreName = act.PreName
        usr.SurName = act.SurName
        usr.Email = act.Email
        usr.Company = act.Company
        If act.Network IsNot Nothing Then usr.TreeId = CInt(act.Network.Id)
        usr.License = CInt(act.License.Value)
        usr.FilterId = act.FilterId
        usr.DownloadValid = act.DownloadValid
        usr.DownloadActive = act.DownloadActive
        usr.SearchValid = act.SearchValid
        usr.SearchActive = act.SearchActive
        usr.LSValid = act.LSValid
        usr.LSActive = act.LSActive
        usr.IsPlusServiceActive = act.PlusServiceActive
        usr.IsSuperAdmin = act.SuperAdmin
        Return usr
    End Function

    Public Sub AddIPCSearch(ByVal ipcLst() As IPCSelect.IPCItem) Implements SIP.Core.Glob.ISearchAreaITF.AddIPCSearch
        ' The advanced-search tab is selected before the block is added through the dialog's
        ' default instance.
        SelectAdvSearch()
        SearchAreaDialog.Default.SearchManager.AddIPCBlock(ipcLst)
    End Sub

    Public Sub AddIPCSearch(ByVal ipcLst() As IPCSelect.IPCItem, ByVal eclaChk As Boolean, ByVal cpcChk As Boolean, ByVal icoChk As Boolean, ByVal ipcChk As Boolean, ByVal smrtChk As Boolean) Implements SIP.Core.Glob.ISearchAreaITF.AddIPCSearch
        SelectAdvSearch()
        SearchAreaDialog.Default.SearchManager.AddIPCBlock(ipcLst, eclaChk, cpcChk, icoChk, ipcChk, smrtChk)
    End Sub

    ''' <summary>
    ''' The True flag with the assignment type marks an applicant block; AddInvSearch passes False
    ''' for inventors. This overload is not part of the interface, so callers need the class type.
    ''' </summary>
    Public Sub AddAppSearch(ByVal appLst As Generic.Dictionary(Of Integer, String), ByVal inAssType As SBApplicant.AppSearchType)
        SelectAdvSearch()
        SearchAreaDialog.Default.SearchManager.AddAppInvBlock(appLst, True, inAssType)
    End Sub

    Public Sub AddInvSearch(ByVal invLst As Generic.Dictionary(Of Integer, String)) Implements SIP.Core.Glob.ISearchAreaITF.AddInvSearch
        SelectAdvSearch()
        SearchAreaDialog.Default.SearchManager.AddAppInvBlock(invLst, False)
    End Sub

    Public Function GetSearchObjectFromFile(ByVal inPath As String) As Search.Object Implements SIP.Core.Glob.ISearchAreaITF.GetSearchObjectFromFile
        Return SearchIO.SearchObjectFromFile(inPath)
    End Function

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
            MeGlob.Glob.SearchHistory = value
        End Set
    End Property

    ''' <summary>
    ''' server tree blocks are used in searcharea
    ''' </summary>
    Public WriteOnly Property ServerTreeList() As SIPServerTreeWPF.ServerTree_Itf
        Set(ByVal value As SIPServerTreeWPF.ServerTree_Itf)
            MeGlob.Glob.ServerTreeList = value
        End Set
    End Property

    ''' <summary>
    ''' Reports the Visible state of the dialog's default instance.
    ''' </summary>
    Public ReadOnly Property Visible() As Boolean
        Get
            Return SearchAreaDialog.Default.Visible
        End Get
    End Property

    Public Sub SaveSearch(ByRef sObj As Search.Object) Implements SIP.Core.Glob.ISearchAreaITF.SaveSearch
        SearchIO.Save(sObj)
    End Sub

    Public Sub SelectAdvSearch() Implements SIP.Core.Glob.ISearchAreaITF.SelectAdvSearch
        SearchAreaDialog.Default.tabCtrlSearch.SelectedTab = SearchAreaDialog.Default.tabAdvSearch
    End Sub

    Public Function CreateSearchReport(ByVal sObj As Search.Object) As String Implements SIP.Core.Glob.ISearchAreaITF.CreateSearchReport
        ' A new ContFinal is created for each report.
        Return New ContFinal().CreateSearchReport(sObj)
    End Function

End Class
