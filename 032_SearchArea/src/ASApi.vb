' Exposes the search area to the host program through one class that forwards calls to the shared
' search dialog instance, to SearchIO and to the process-wide state in MeGlob.Glob, and re-raises
' the dialog's two search events to its own listeners. Init must run first: it stores the user and
' database path in the global state, creates the saved search list and subscribes to the dialog
' events, and ShowDialog and Show throw until it has run. The Add...Search methods switch the
' dialog to its advanced tab before adding a block. Several property setters and the GetSearchList
' overloads write straight into the shared global state, so later calls anywhere see their values.
Imports Siptextsearch
Imports cSearchConverter
Imports SBApplicant
Imports IPCSelect
Imports VelneZa

Public Class Itf

#Region "SipServiceObtain enents and methods"
   ''' <summary>
   ''' Raised with the dialog's arguments unchanged each time the dialog raises its own
   ''' SearchAdvanced; FormMain_SearchAdvanced does the forwarding.
   ''' </summary>
   Public Event SearchAdvanced(ByVal sObj As IxsaLix.Types.Search.Object, _
      ByVal search As SearchBase, ByVal SearchInResult As Boolean, ByVal FullTextTerms As String)
   Public Event SearchPatNo(ByVal patNoLst As List(Of PatentNumberParser.TypePatNo), ByVal patNoSearchOptions As Integer)

   ''' <summary>
   ''' Stores the user and path in the shared global state, creates a fresh saved search list, then
   ''' marks this instance initialised and attaches the dialog handlers; until this has run, Show
   ''' and ShowDialog throw SipNotInitializedException.
   ''' </summary>
   Public Sub Init(ByVal inUser As IxsaLix.Types.User, ByVal inSearchDbPath As String)
      MeGlob.Glob.User = inUser
      Common.Diagnostics.Log.Write("SearchArea::Init start")
      MeGlob.Glob.SearchDbPath = inSearchDbPath
      MeGlob.Glob.SearchList = New SavedSearchList
      Common.Diagnostics.Log.Write("SearchArea::Init done")
      Dim str As String = LngSelect.LocalisationDb.GetLng(CLng(0))
      mInitDone = True
      AddHandler SearchAreaDialog.Default.SearchPatNo, AddressOf FormMain_SearchPatNo
      AddHandler SearchAreaDialog.Default.SearchAdvanced, AddressOf FormMain_SearchAdvanced
   End Sub

   ''' <summary>
   ''' Both overloads select the advanced tab first; this one passes only the list, while the other
   ''' also passes the five classification flags.
   ''' </summary>
   Public Sub AddIPCSearch(ByVal ipcLst() As IPCSelect.IPCItem)
      SelectAdvSearch()
      SearchAreaDialog.Default.SearchManager.AddIPCBlock(ipcLst)
   End Sub
   Public Sub AddIPCSearch(ByVal ipcLst() As IPCSelect.IPCItem, ByVal eclaChk As Boolean, _
      ByVal cpcChk As Boolean, ByVal icoChk As Boolean, ByVal ipcChk As Boolean, _
      ByVal smrtChk As Boolean)
      SelectAdvSearch()
      SearchAreaDialog.Default.SearchManager.AddIPCBlock(ipcLst, eclaChk, cpcChk, icoChk, ipcChk, smrtChk)
   End Sub
   ''' <summary>
   ''' The True flag here, against False in AddInvSearch, is what separates the two requests to the
   ''' shared AddAppInvBlock call; only this one passes a search type.
   ''' </summary>
   Public Sub AddAppSearch(ByVal appLst As Dictionary(Of Int32, String), ByVal inAssType As SBApplicant.AppSearchType)
      SelectAdvSearch()
      SearchAreaDialog.Default.SearchManager.AddAppInvBlock(appLst, True, inAssType)
   End Sub

   Public Sub AddInvSearch(ByVal invLst As Dictionary(Of Int32, String))
      SelectAdvSearch()
      SearchAreaDialog.Default.SearchManager.AddAppInvBlock(invLst, False)
   End Sub

   Public Function GetSearchObjectFromFile(ByVal inPath As String) As IxsaLix.Types.Search.Object
      Return SearchIO.SearchObjectFromFile(inPath)
   End Function

   ''' <summary>
   ''' ByRef lets SearchIO.SetSearchObjectValid replace the caller's variable, not only change the
   ''' object it refers to.
   ''' </summary>
   Public Sub SetSObjValid(ByRef sObj As IxsaLix.Types.Search.Object)
      SearchIO.SetSearchObjectValid(sObj)
   End Sub

   ''' <summary>
   ''' Overwrites the global user and database path before reading, so this call also changes the
   ''' state later used by SearchList and every other reader of MeGlob.Glob, even if Init never ran.
   ''' </summary>
   Public Function GetSearchList(ByVal inUser As IxsaLix.Types.User, _
      ByVal inSearchDbPath As String) As Hashtable
      MeGlob.Glob.User = inUser
      MeGlob.Glob.SearchDbPath = inSearchDbPath
      Return SearchIO.GetSearchList()
   End Function

   ''' <summary>
   ''' The Int64 type is cast directly to SearchIO.SearchLocation, so it has to be one of that
   ''' enum's values; no range check is made here.
   ''' </summary>
   Public Function GetSearchList(ByVal inUser As IxsaLix.Types.User, _
    ByVal inSearchDbPath As String, ByVal type As Int64) As Hashtable
      MeGlob.Glob.User = inUser
      MeGlob.Glob.SearchDbPath = inSearchDbPath
      Return SearchIO.GetSearchList(CType(type, SearchIO.SearchLocation))
   End Function

   Public Function SearchToText(ByVal inCond As String, ByVal makeShort As Boolean) As String
      Return SearchFieldParser.FieldToText(inCond, makeShort)
   End Function

   ''' <summary>
   ''' Unlike GetSearchList, takes no user or path and reads with whatever values the global state
   ''' holds now; each access performs a new read.
   ''' </summary>
   Public ReadOnly Property SearchList() As Hashtable
      Get
         Return SearchIO.GetSearchList()
      End Get
   End Property
#End Region

#Region "SipServiceInstance properties"
   ''' <summary>
   ''' Backed by the shared global result set rather than by this instance, so a value set here is
   ''' what all other users of MeGlob.Glob see.
   ''' </summary>
   Public Property ResultList() As VelneZa.ResultSet.ResultSetList
      Get
         Return MeGlob.Glob.ResultSet
      End Get
      Set(ByVal Value As VelneZa.ResultSet.ResultSetList)
         MeGlob.Glob.ResultSet = Value
      End Set
   End Property

   Dim mParentForm As System.Windows.Forms.Form = Nothing
   Public Property ParentForm() As System.Windows.Forms.Form
      Get
         Return mParentForm
      End Get
      Set(ByVal Value As System.Windows.Forms.Form)
         mParentForm = Value
      End Set
   End Property

   ''' <summary>
   ''' Write-only: the history is put into the global state for the search code to read, and no
   ''' getter exists here.
   ''' </summary>
   Public WriteOnly Property SearchHistory() As Object
      Set(ByVal Value As Object)
         MeGlob.Glob.SearchHistory = Value
      End Set
   End Property

   Public WriteOnly Property ServerTreeList() As SIPServerTreeWPF.ServerTree_Itf
      Set(ByVal Value As SIPServerTreeWPF.ServerTree_Itf)
         MeGlob.Glob.ServerTreeList = Value
      End Set
   End Property

   ''' <summary>
   ''' Backed by the global XMLCondition field, so it is shared across all instances of this class.
   ''' </summary>
   Public Property XMLCondition() As String
      Get
         Return MeGlob.Glob.XMLCondition
      End Get
      Set(ByVal Value As String)
         MeGlob.Glob.XMLCondition = Value
      End Set
   End Property

   Public ReadOnly Property Visible() As Boolean
      Get
         Return SearchAreaDialog.Default.Visible
      End Get
   End Property
#End Region

#Region "SipServiceObtain pass-thru methods"
   ''' <summary>
   ''' ByRef so SearchIO.Save can replace the caller's object reference.
   ''' </summary>
   Public Sub SaveSearch(ByRef sObj As IxsaLix.Types.Search.Object)
      SearchIO.Save(sObj)
   End Sub
   Public Function SaveXMLSearch(ByVal inXML As String, ByVal newName As String) As Boolean
      Return SearchAreaDialog.Default.SearchManager.SaveXMLSearch(inXML, newName)
   End Function

   Public Sub SelectAdvSearch()
      SearchAreaDialog.Default.tabCtrlSearch.SelectedTab = SearchAreaDialog.Default.tabAdvSearch
   End Sub

   ''' <summary>
   ''' A new ContFinal is built on each call only to produce the report text; it is not shown or
   ''' kept.
   ''' </summary>
   Public Function CreateSearchReport(ByVal sObj As IxsaLix.Types.Search.Object) As String
      Dim aFinalContainer As New ContFinal()
      Return aFinalContainer.CreateSearchReport(sObj)

   End Function
#End Region

#Region "SipServiceInstance methods"
   ''' <summary>
   ''' Guard for Show and ShowDialog; mInitDone becomes True only in Init and nothing here resets
   ''' it.
   ''' </summary>
   Private Sub CheckInitDone()
      If Not (mInitDone) Then
         Throw New Common.Exceptions.SipNotInitializedException()
      End If
   End Sub

   Dim mInitDone As Boolean = False
   ''' <summary>
   ''' Records the parent for later ShowSearch calls, makes sure the dialog's window handle exists
   ''' before showing it modally, and returns the dialog's IsOk once the modal call returns.
   ''' </summary>
   Public Function ShowDialog(ByVal parForm As System.Windows.Forms.Form, _
        ByVal clearSearch As Boolean) As Boolean
      CheckInitDone()
      mParentForm = parForm
      SearchAreaDialog.Default.CreateHandle()
      SearchAreaDialog.Default.ShowDialog(parForm, clearSearch, False)
      Return SearchAreaDialog.Default.IsOk
   End Function

   ''' <summary>
   ''' Does not call CheckInitDone and reuses the parent stored by an earlier ShowDialog or Show,
   ''' which is Nothing if neither has run.
   ''' </summary>
   Public Sub ShowSearch(ByVal inSObj As IxsaLix.Types.Search.Object)
      SearchAreaDialog.Default.SearchObject = inSObj
      SearchAreaDialog.Default.CreateHandle()
      SearchAreaDialog.Default.Show(mParentForm)
   End Sub


   ''' <summary>
   ''' If the first show throws, the error is reported, the dialog is reset, both handlers are
   ''' attached again so events raised by the reset dialog still reach this class, and the show is
   ''' retried once; a second failure is reported and shown in a message box instead of being
   ''' thrown.
   ''' </summary>
   Public Sub Show(ByVal parForm As System.Windows.Forms.Form, ByVal clearSearch As Boolean, _
   ByVal checkPublicSegments As Boolean)
      CheckInitDone()
      mParentForm = parForm
      SearchAreaDialog.Default.CreateHandle()
      Try
         SearchAreaDialog.Default.Show(parForm, clearSearch, checkPublicSegments)
      Catch e As Exception
         Common.Diagnostics.ErrorReporting.ReportError(e)
         Try
            SearchAreaDialog.ResetFormMain()
            AddHandler SearchAreaDialog.Default.SearchPatNo, AddressOf FormMain_SearchPatNo
            AddHandler SearchAreaDialog.Default.SearchAdvanced, AddressOf FormMain_SearchAdvanced

            SearchAreaDialog.Default.CreateHandle()
            SearchAreaDialog.Default.Show(parForm, clearSearch, checkPublicSegments)
         Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
         End Try
      End Try
   End Sub

   Public Sub Close()
      SearchAreaDialog.Default.Hide(False)
   End Sub

   ''' <summary>
   ''' Attached in Init and again after a reset in Show; passes the dialog's patent number list and
   ''' options on unchanged.
   ''' </summary>
   Private Sub FormMain_SearchPatNo(ByVal patNoLst As List(Of PatentNumberParser.TypePatNo), ByVal patNoSearchOptions As Integer)
      RaiseEvent SearchPatNo(patNoLst, patNoSearchOptions)
   End Sub

   Private Sub FormMain_SearchAdvanced(ByVal sObj As IxsaLix.Types.Search.Object, _
   ByVal search As SearchBase, ByVal SearchInResult As Boolean, ByVal FullTextTerms As String)
      RaiseEvent SearchAdvanced(sObj, search, SearchInResult, FullTextTerms)
   End Sub
#End Region

End Class


''' <summary>
''' The shared field is process-wide and reachable without an instance; it stays Nothing until some
''' code assigns it.
''' </summary>
Public Class DownloadAreaFormResultSet
   Public Shared g_DownloadAreaFormResultSet As IDownloadAreaFormResultSet
End Class
