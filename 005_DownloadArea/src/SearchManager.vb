Imports System.IO
Imports Common.DB
Imports IxsaLix.Types
Imports IxsaLix.Types.Search
Imports IxsaLix.Types.TypeResult
Imports DocumentLinkBrowser
Imports FamilyView
Imports RentaRia
Imports SearchArea
Imports WindowsFormsIntegration.InavControlHost
Imports SearchArea.PatentNumberParser
Imports VelneZa.History
Imports VelneZa.History.SearchHistory
Imports VelneZa.ResultSet
Imports VelneZa.ServerObject
Imports VelneZa.SipTextSearch
Imports VelneZa.Tasks
Imports VelneZa.Tasks.Research
Imports VelneZa.User
Imports InavBasics.Threading
Imports System.Threading
Imports WPFCommon.StatusViewer
Imports WPFCommon.StatusViewer.StatusViewer
Imports VelneZa
Imports Common
Imports LngSelect
Imports Common.Controls
Imports SIP.Core
Imports VelneZa.DocDataDownload
Imports SIP.TextHighlighting
Imports ChartCreator

''' <summary>
''' this is still used in patnosearchcontrol
''' </summary>
Public Class SearchManager
  ''' <summary>
  ''' Shared across all instances and set only by INVOKE_InitSearchObject. While it is False,
  ''' OpenResearchOverview builds a separate SearchManager just to run the initialisation.
  ''' </summary>
  Public Shared sObjIsInit As Boolean

#Region "Result info"
  Public Sub ClearResult()
    resultStartPos = 0
    resultMaxCount = 0
    resultActCount = 0
    serverTabId = 0
  End Sub

  Public Function IsResultEmpty() As Boolean
    ' True only when all four fields are zero, i.e. right after ClearResult. The doc, member and
    ' family counts are not checked and are never reset there.
    Return (resultStartPos = 0 And resultMaxCount = 0 And resultActCount = 0 And serverTabId = 0)
  End Function
#End Region

#Region "SearchObject"

  Private WithEvents m_SearchObject As SearchArea.SearchArea_Itf = Nothing
  Private WithEvents m_SearchAreaDlg As SearchAreaDialog = Nothing 'STATIC instance
  Private WithEvents m_frmResearchOverview As FormResearchOverview = Nothing
  ''' <summary>
  ''' Declared WithEvents so OpenSearchFomSearchObj is routed to ShowSearchFromSearchObject.
  ''' </summary>
  Private WithEvents m_FormSegmentDetails As SIPServerTreeWPF.FormSegmentDetails = Nothing ' needed for DTMF handler
  Private actSrchShEty As Entry.Base = Nothing
  Public noResultAppend As Boolean = False

  Public ReadOnly Property Visible() As Boolean
    Get
      If (m_SearchObject Is Nothing) Then
        Return False
      End If
      Try
        Return (SearchObject.Visible)
      Catch ex As Exception
        MsgBox("Error in property SearchManager.Visible: " & ex.Message, MsgBoxStyle.Critical)
      End Try
      Return (False)
    End Get
  End Property

  Public Sub OpenResearchOverview()
    If (Me.m_frmResearchOverview Is Nothing) Then
      Me.m_frmResearchOverview = New FormResearchOverview()
    End If
    If (m_frmResearchOverview.Visible) Then
      m_frmResearchOverview.Hide()
    End If

    If (sObjIsInit = False) Then
      Dim sM As New SearchManager
      sM.InitSearchObject()
    End If

    ' The overview's one location is Global (the server's saved searches).
    m_frmResearchOverview.Init(FormResearchOverview.EShowType.open, Location.global, FormResearchOverview.EContextType.eDownloadArea)
    m_frmResearchOverview.Show()
  End Sub

  ''' <summary>
  ''' creates a search report based on a  SearchObject
  ''' </summary>
  ''' <param name="sObj"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function CreateSearchReport(ByVal sObj As IxsaLix.Types.Search.Object) As String
    Return (SearchObject.CreateSearchReport(sObj))
  End Function

  ''' <summary>
  ''' update result set list view
  ''' </summary>
  ''' <remarks>this function was used in the old version for updating titles in the titlebar
  ''' this is not necessary anymore, but due to less testing i left it that way
  ''' its used at several places
  ''' </remarks>
  Public Sub UpdateResultList()
    ResultSetList.Default.Init()
  End Sub

  Public Sub InitSearchObject()
    MeGlob.Glob1.FormOverView.CreateHandle()
    ' Invoke needs a window handle, hence CreateHandle first. It runs the setup on the thread that
    ' owns FormOverView and blocks the caller until the setup has finished.
    MeGlob.Glob1.FormOverView.Invoke(New MethodInvoker(AddressOf INVOKE_InitSearchObject))
  End Sub
  Private Sub INVOKE_InitSearchObject()
    Try
      ' m_SearchObject is assigned before Init runs. If Init throws, the field stays set, so the
      ' SearchObject getter does not try again and only sObjIsInit reports the failure.
      m_SearchObject = New SearchArea.SearchArea_Itf
      m_SearchObject.Init()
      SIP.Core.Glob.SearchArea = m_SearchObject
      m_SearchObject.SearchHistory = SearchHistory.Instance

      ' init local search mask with tree list from local dtmf file
      m_SearchObject.ServerTreeList = MeGlob.Glob1.PubSgtPool
      m_FormSegmentDetails = SIPServerTreeWPF.FormSegmentDetails.Default

      sObjIsInit = True
    Catch ex As Exception
      MsgBox("Error in invoke function InitSearchObject: " & ex.Message, MsgBoxStyle.Critical)
      ' Leaving the flag False lets the next OpenResearchOverview call try again.
      sObjIsInit = False
    End Try

  End Sub
  ''' <summary>
  ''' Creates and initialises the search area on first access, so every member that goes through
  ''' this property may trigger the UI-thread initialisation.
  ''' </summary>
  Public ReadOnly Property SearchObject() As SearchArea.SearchArea_Itf
    Get
      If (m_SearchObject Is Nothing) Then
        InitSearchObject()
      End If
      Return (m_SearchObject)
    End Get
  End Property

  Public ReadOnly Property ResearchOverview() As FormResearchOverview
    Get
      Return (m_frmResearchOverview)
    End Get
  End Property

  ''' <summary>
  '''result handler for select search window
  ''' </summary>
  ''' <param name="sObj"></param>
  ''' <param name="t"></param>
  ''' <remarks></remarks>
  Private Sub FormResearchOverview_SearchSelected(ByVal sObj As IxsaLix.Types.Search.Object, ByVal t As FormResearchOverview.SearchSelectType) Handles m_frmResearchOverview.OpenOrExecuteSelectedSearch
    If (t = FormResearchOverview.SearchSelectType.Open) Then
      OpenSearchDialog(False, sObj, False)
    ElseIf (t = FormResearchOverview.SearchSelectType.Execute) Then
      RunStdSearch(sObj, False)
    End If
  End Sub

  Public Function SearchToText(ByVal inCond As String, ByVal makeShort As Boolean) As String
    Return (SearchObject.SearchToText(inCond, makeShort))
  End Function

  Public Function GetSearchObjectFromFile(ByVal inPath As String) As Search.Object
    Return (SearchObject.GetSearchObjectFromFile(inPath))
  End Function
  Public Sub SaveSearch(ByRef sObj As Search.Object)
    SearchObject.SaveSearch(sObj)
  End Sub
  Public Sub SetSObjValid(ByRef sObj As Search.Object)
    SearchObject.SetSObjValid(sObj)
  End Sub

#Region "Patent Number"

  Public Sub OpenPatNoDialog(Optional ByVal inCond As String = Nothing)
    If (inCond IsNot Nothing) Then
      FormSearchPatentNumber.Instance.SetCond(inCond)
    End If
    FormSearchPatentNumber.Instance.ShowDialog()
    If (FormSearchPatentNumber.Instance.isOK) Then
      RunPatNoSearch(FormSearchPatentNumber.Instance.patNoLst, FormSearchPatentNumber.Instance.searchOptions)
    End If
  End Sub
  Public Sub RunPatNoSearch(ByVal patNoList As List(Of TypePatNo))
    RunPatNoSearch(patNoList, SearchArea.PatSearchOption.none)
  End Sub
  Public Sub RunPatNoSearch(ByVal patNoList As List(Of TypePatNo), ByVal searchOptions As SearchArea.PatSearchOption)
    ' An empty list returns before anything is shown or recorded in history.
    If (patNoList.Count = 0) Then
      Return
    End If
    HideStartpage()
    MeGlob.Glob1.FormOverView.ShowWaitMessage()
    Try
      Dim sResult As SearchResult = ExecutePatNoSearch(patNoList, searchOptions)
      ReadSearchResult(sResult)
    Catch ex As Exception
      MeGlob.Glob1.FormOverView.ShowErrorMessage("Error: " & ex.Message)
    End Try
  End Sub

  Public Function IsSearchAreaDialogExisting() As Boolean
    Return (m_SearchAreaDlg IsNot Nothing)
  End Function

  Private Function ExecutePatNoSearch(ByVal inPatNoList As List(Of TypePatNo), ByVal searchOptions As Integer) As SearchArea.SearchResult
    Dim xmlCondition As String
    Dim xmlResult As String = ""
    Dim shEty As Entry.PatNoSearch
    Dim sResult As SearchArea.SearchResult
    xmlCondition = ConditionMaker.CreatePatNoCondition(inPatNoList, searchOptions)
    ' The history entry is added before the server call, so both a server refusal and a parse
    ' failure end up as errors on that entry.
    shEty = SearchHistory.Instance.AddPatNumSearch(xmlCondition)
    ' On failure xmlResult holds the server message, which is stored in history and thrown.
    If (Not MeGlob.Glob1.Server.ExecutePatNoSearch(xmlCondition, searchOptions, xmlResult)) Then
      SearchHistory.Instance.SetError(shEty, xmlResult)
      Throw New Exception(xmlResult)
    End If
    Try
      sResult = SearchResult.Parse(xmlResult)
      shEty.FromSearchResult(sResult.ResultSetId, sResult.DocCount, sResult.MemCount, sResult.FamCount)
      SearchHistory.Instance.UpdateEty(shEty)
    Catch ex As Exception
      SearchHistory.Instance.SetError(shEty, xmlResult)
      Throw (ex)
    End Try
    Return (sResult)
  End Function
#End Region

  ''' <summary>
  ''' open instance of the search facility
  ''' </summary>
  ''' <param name="clearSearch">clears internal search condition of the search facility</param>
  ''' <param name="inSObj"></param>
  ''' <remarks>
  ''' the external search condition (search obj) may be + data
  '''</remarks>
  '''
  Public Sub OpenSearchDialog(Optional ByVal clearSearch As Boolean = False, Optional ByVal inSObj As Search.Object = Nothing, _
                              Optional ByVal checkPublicSegments As Boolean = False)
    If (inSObj IsNot Nothing) Then
      SearchObject.SelectAdvSearch()
    End If
    ' A given search object overrides the checkPublicSegments argument.
    If (inSObj IsNot Nothing) Then
      checkPublicSegments = inSObj.searchInPublicSegments
    End If

    ShowSearchDialog(inSObj, clearSearch, checkPublicSegments)
  End Sub

  Private Sub ShowSearchDialog(ByVal inSObj As Search.Object, ByVal clearSearch As Boolean, _
                               ByVal checkPublicSegments As Boolean)
    Try

      If Not SearchObject.m_bInitDone Then
        Throw New Exception("SUB INIT WAS NOT CALLED | YOU MUST CALL SUB INIT FIRST")
      End If

      Dim owner As Form = Nothing
      Dim owned2 As Boolean = False

      ' A SearchAreaDialog already owned by FormOverView is reused with no owner passed. Otherwise
      ' the default instance is reset and shown owned by FormOverView.
      For Each frm As Form In MeGlob.Glob1.FormOverView.OwnedForms
        If frm.Name = "SearchAreaDialog" Then
          owned2 = True
          Exit For
        End If
      Next

      If Not owned2 Then
        SearchAreaDialog.ResetFormMain()
        owner = MeGlob.Glob1.FormOverView
      End If
      SearchAreaDialog.Default.CreateHandle()
      SearchAreaDialog.Default.SearchObject = inSObj
      SearchAreaDialog.Default.Show(owner, clearSearch, checkPublicSegments)

    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Critical)
    End Try
    ' This also runs after an exception above. The assignment is what connects the dialog's
    ' SearchPatNo and SearchAdvanced events to the handlers here.
    m_SearchAreaDlg = SearchAreaDialog.Default
  End Sub

  Public Sub CloseSearchDialog()
    SearchAreaDialog.Default.Hide()
  End Sub


  '' start a patent number search from advenced search
  Private Sub SearchObject_StartPatNoSrch(ByVal patNoList As List(Of TypePatNo), ByVal searchOptions As Integer) Handles m_SearchAreaDlg.SearchPatNo
    ' The dialog raises the options as an Integer; they are converted to the enum here.
    Dim x As SearchArea.PatSearchOption = searchOptions
    RunPatNoSearch(patNoList, x)
  End Sub

  Private Sub SearchAreaDialog_SearchAdvanced(ByVal sObj As Search.Object, ByVal search As SearchArea.SearchBase, _
                                              ByVal SearchInResult As Boolean, ByVal FullTextTerms As String) Handles m_SearchAreaDlg.SearchAdvanced
    RunStdSearchAsync(sObj, search, SearchInResult, FullTextTerms)
  End Sub

  'standard means here: advanced
  Public Sub RunStdSearch(ByVal sObj As Search.Object, ByVal searchInResult As Boolean)
    Dim cnt As New ContFinal
    Dim search As SearchArea.SearchBase
    If (sObj IsNot Nothing) Then
      If (cnt.OpenFromSearchObj(sObj, False, False)) Then
        search = cnt.GetSearch()
        ' Despite the name, this runs synchronously on the caller's thread. Only the advanced
        ' search dialog path starts a separate thread.
        THREAD_RunStdSearchAsync(sObj, search, searchInResult, "")
      Else
        Throw New Exception(" OpenFromSearchObj failed ")
      End If
    Else
      Throw New Exception("No Search defined")
    End If
  End Sub

  Private Sub RunStdSearchAsync(ByVal sObj As Search.Object, ByVal search As SearchArea.SearchBase, _
                                ByVal searchInResult As Boolean, ByVal ftTerms As String)
    Dim thr As New Thread(Sub() THREAD_RunStdSearchAsync(sObj, search, searchInResult, ftTerms))
    ' The worker shows message boxes and calls into Windows Forms objects, which expect a
    ' single-threaded apartment.
    thr.SetApartmentState(ApartmentState.STA)
    thr.Name = "THREAD_RunStdSearchAsync"
    thr.Start()
  End Sub

  Private Sub THREAD_RunStdSearchAsync(ByVal sObj As IxsaLix.Types.Search.Object, ByVal search As SearchArea.SearchBase, ByVal searchInResult As Boolean, ByVal ftTerms As String)
    'create history entry for this search
    Try
      HideStartpage()
      ' calls the SIP global search to get a number of result sets for different document/dataset types
      MeGlob.Glob1.FormOverView.OnRunStdSearch()
      Dim xml As String = VelneZa.GlobalSearch.GlobalSearch_Itf.SearchObjectToXml(sObj)
      ' The history entry is created before the search runs, so a later failure can be recorded
      ' against it. A Nothing entry goes to the error path and the search is never executed.
      actSrchShEty = SearchHistory.Instance.AddSearch(xml)
      If (actSrchShEty Is Nothing) Then
        Throw New NullReferenceException
      End If
    Catch ex As Exception
      Try
        MeGlob.Glob1.FormOverView.ShowErrorMessage(ex.Message)
        ShowErrorDialog(ex.Message)
      Catch exSub As Exception
        Common.Diagnostics.ErrorReporting.ReportError(exSub)
      End Try
      ' Leaving here means the server search is never started when the history entry or the UI
      ' preparation fails.
      Exit Sub
    End Try

    Try
      ' actSrchShEty is an instance field. A second search started before this one returns
      ' replaces it, and the updates below then go to the newer history entry.
      Dim res As SearchArea.SearchResult = RunStdSearch_Intern(sObj, search, searchInResult)
      actSrchShEty.FromSearchResult(res.ResultSetId, res.DocCount, res.MemCount, res.FamCount)
      actSrchShEty.FtTerms = ftTerms
      SearchHistory.Instance.UpdateEty(actSrchShEty)
      ' The counts are already stored in history at this point. An empty xml only stops the result
      ' from being shown; it does not mark the entry as an error.
      If (String.IsNullOrEmpty(res.xml)) Then
        MeGlob.Glob1.FormOverView.ShowErrorMessage("Server result failed")
      Else
        ' the fulltext search result lst is part of this search and is tried to reconstructed with the result.xml
        ' from today(newer) servers we will get the ftsearchresult lst as plain text

        SetSearchWordHightlighting(ftTerms)
        ReadSearchResult(res)
        ' The result set is appended to or saved only when the process service is not active.
        If (Not VelneZa.User.Login.IsProcessServiceActive()) Then
          SaveSearchResultSet(sObj)
        End If
        If (MeGlob.Glob1.m_FormResultSetOverview IsNot Nothing) Then
          ' serverTabId and resultMaxCount are set by ReadSearchResult through SetResultInfo, so
          ' this call must stay after it.
          MeGlob.Glob1.m_FormResultSetOverview.SetGlobSearchParameters(serverTabId, resultMaxCount)
        End If
      End If
    Catch ex As Exception
      If (actSrchShEty IsNot Nothing) Then
        SearchHistory.Instance.SetError(actSrchShEty, ex.Message)
      End If
      Try
        MeGlob.Glob1.FormOverView.ShowErrorMessage(ex.Message)
        ShowErrorDialog(ex.Message)
      Catch exSub As Exception
        MsgBox("Error in THREAD_RunStdSearchAsync: " & exSub.Message, MsgBoxStyle.Critical)
      End Try
    End Try
  End Sub


  Private Function RunStdSearch_Intern(ByVal sObj As IxsaLix.Types.Search.Object, ByVal search As SearchArea.SearchBase, ByVal searchInResult As Boolean) As SearchArea.SearchResult
    ' Searching inside a result needs an open result; serverTabId 0 means none is loaded.
    If ((searchInResult) AndAlso (serverTabId = 0)) Then
      Throw New Exception("No result opened")
    End If

    SetSObjValid(sObj)

    Dim searchProcessor1 As SearchArea.SearchProcessor
    Dim sRes As SearchArea.SearchResult

    Try

      If (searchInResult = True) Then
        ' Narrows the new search to the current result: the search AND a ResultSearch on the
        ' current serverTabId.
        Dim locSearch As New SearchArea.SearchOperator
        locSearch.Type = SearchArea.SearchOperator.SearchOperatorType.andoperator
        locSearch.Search1 = search
        Dim searchInResult1 As New SearchArea.ResultSearch
        searchInResult1.ServerTabId = serverTabId
        locSearch.Search2 = searchInResult1

        search = locSearch
      End If

      searchProcessor1 = New SearchArea.SearchProcessor 'the class contains a asy-callback for disconnect
      Dim retVal As Object = Nothing

      ' A positive actionId runs the search as a server action instead of a plain search.
      If (sObj.actionId > 0) Then
        retVal = searchProcessor1.ExecuteAction(search, sObj.actionId)
      Else
        retVal = searchProcessor1.ExecuteSearch(search)
      End If

      sRes = retVal

    Catch ex As Exception
      MeGlob.Glob1.FormOverView.ShowErrorMessage(ex.Message)
      Throw (ex)

    End Try
    Return (sRes)
  End Function

  Public Sub ReadSearchResult(ByVal searchResult As SearchArea.SearchResult, _
                              Optional ByVal inClearLists As Boolean = True, _
                              Optional ByVal updateSearchHistory As Boolean = True, _
                              Optional ByVal resetSelSgtId As Boolean = True)
    MeGlob.Glob1.FormOverView.HideStartPage()
    ' By default the selected segment is cleared, because it belonged to the previous result.
    If (resetSelSgtId) Then
      VelneZa.SegmentModel.DefaultSegment = Nothing
    End If

    MeGlob.Glob1.FormOverView.UpdateTitle()
    ' Running downloads are aborted before SetResultInfo replaces serverTabId, so they cannot
    ' deliver data from the previous result.
    MeGlob.Glob1.FormOverView.Abort()   ' cancel last download's
    SetResultInfo(searchResult, updateSearchHistory)
    MeGlob.Glob1.FormOverView.ShowResult(searchResult, inClearLists)
    If (searchResult.Success) Then
      ' Member data is downloaded only for a successful result; the list is still shown and the
      ' menu updated either way.
      MeGlob.Glob1.FormOverView.StartDownloadData(SipResultList.DownloadMemberDataOptions.visible)
    End If
    MeGlob.Glob1.FormOverView.UpdateMenu(False)
    If (MeGlob.Glob1.Analyse IsNot Nothing) Then
      ' The counts and ids come from MeGlob.Glob1.Search rather than from Me, so they match the
      ' result just read only when this instance is that global one.
      If (MeGlob.Glob1.Analyse.IpcIsVisible AndAlso MeGlob.Glob1.Search.resultActCount > 0) Then
        MeGlob.Glob1.Analyse.RefreshIpcLst(MeGlob.Glob1.Search.serverTabId, 100) ' make sure the data is on the server
      End If
      If (MeGlob.Glob1.Analyse.CpcIsVisible AndAlso MeGlob.Glob1.Search.resultActCount > 0) Then
        MeGlob.Glob1.Analyse.RefreshCpcLst(MeGlob.Glob1.Search.serverTabId, 100) ' make sure the data is on the server
      End If
    End If
    If (MeGlob.Glob1.Analyse IsNot Nothing) Then
      If (MeGlob.Glob1.Analyse.IsAutoClassVisible AndAlso MeGlob.Glob1.Search.resultActCount > 0) Then
        MeGlob.Glob1.Analyse.RefreshAutoClass(MeGlob.Glob1.Search.serverTabId)
      End If
      If (MeGlob.Glob1.Analyse.IsUserClassVisible AndAlso MeGlob.Glob1.Search.resultActCount > 0) Then
        MeGlob.Glob1.Analyse.RefreshUserClass(MeGlob.Glob1.Search.serverTabId)
      End If
    End If

  End Sub

#Region "result info"
  Public serverTabId As Integer = 0 ' interal id to the last executed search
  Public resultMaxDocCount As Long ' max patents/documents
  Public resultMaxMemCount As Long ' max patents/documents
  Public resultMaxFamCount As Long ' max patents/documents
  Public resultStartPos As Long ' offset, start of loaded subset from the result
  Public resultMaxCount As Long ' max patents/documents as given in the search result
  Public resultActCount As Long ' "loaded count" - start + startpos was > max
  Public Sub SetResultInfo(ByVal x As SearchArea.SearchResult, Optional ByVal updateSearchHistory As Boolean = True)
    serverTabId = x.ResultSetId
    resultMaxDocCount = x.DocCount
    resultMaxMemCount = x.MemCount
    resultMaxFamCount = x.FamCount
    resultMaxCount = x.MaxCount
    resultStartPos = x.StartIndex
    ' Number of loaded rows, e.g. StartIndex 0 and EndIndex 50 give 50. This is not the total,
    ' which is in MaxCount.
    resultActCount = x.EndIndex - x.StartIndex
    StatusViewer.Instance.SetResultCount(resultMaxDocCount, resultMaxMemCount, resultMaxFamCount)
    StatusViewer.Instance.SetText(CStr(resultActCount), True, StatusViewer.typeStat.Loaded, 0)
  End Sub
#End Region

  ''' <summary>
  ''' Default and Amount1 share the value 1, so both map to the Default case (50). Undefined or any
  ''' value outside 1 to 4 throws in HowManyMorePatents.
  ''' </summary>
  Public Enum EnumSearchMoreIndex
    eSearchMoreIndex_Undefined = -1
    eSearchMoreIndex_Default = 1
    eSearchMore_Amount1 = 1
    eSearchMore_Amount2 = 2
    eSearchMore_Amount3 = 3
    eSearchMore_Complete = 4
  End Enum
  Public Shared Function HowManyMorePatents(ByVal eMoreIndex As EnumSearchMoreIndex) As Int32
    Select Case eMoreIndex
      Case EnumSearchMoreIndex.eSearchMoreIndex_Default
        Return 50
      Case EnumSearchMoreIndex.eSearchMore_Amount2
        Return 500
      Case EnumSearchMoreIndex.eSearchMore_Amount3
        Return 5000
      Case EnumSearchMoreIndex.eSearchMore_Complete
        Return 10000
      Case Else
        Throw New Exception("Error in function 'HowMuchMorePatents': Invalid argument")
    End Select
  End Function

  ''' <summary>
  ''' addional result data on the server
  ''' </summary>
  ''' <param name="resStr">maybe serever error message</param>
  ''' <param name="rstCnt">no of patents/documents</param>
  ''' <param name="svrCreateUser">user which </param>
  ''' <returns>true if more date was loaded</returns>
  ''' <remarks></remarks>
  Public Function SearchMore(ByRef resStr As String, Optional ByVal rstCnt As Long = 50, _
                             Optional ByVal svrCreateUser As Long = 0) As Boolean
    Dim isOK As Boolean = False

    ' A count of 0 is replaced by 50, so callers passing the default rstCount 0 (e.g.
    ' LoadResultSet) always request 50 rows.
    If (rstCnt = 0) Then
      rstCnt = 50 ' prevent request of 0
    End If

    ' This checks MeGlob.Glob1.Search, not Me; a zero id there means no server-side result is
    ' open, and nothing is requested.
    If (MeGlob.Glob1.Search.serverTabId = 0) Then
      ' remote client
      MsgBox(LngSelect.My.Resources.strings.cantGetMoreLastResultNotAvailable, MsgBoxStyle.Information)
      Return isOK
    End If
    isOK = MeGlob.Glob1.Server.SearchMore(rstCnt, resStr, svrCreateUser, True)
    If Not isOK Then
      ' This literal is the server's end-of-data reply. It is not shown, but the call still
      ' returns False.
      If resStr <> "all data's read" Then MsgBox(resStr, MsgBoxStyle.Information, "SIP Server Message")
    End If
    Return isOK
  End Function

  Public Sub ResultList_PatentSelected(ByVal memId As Integer, ByVal docId As Integer, ByVal title As String, ByVal abst As String, ByVal applicant As String, ByVal inventor As String, ByVal filed As Date, ByVal cc As String, ByVal docNo As String, ByVal kd As String, ByVal img As Image)
    If (memId > 0) Then
      If (VelneZa.User.Login.StartMode = InavStartType.ResearchTask) Then
        ' The active task's member is updated only when the client runs in Research start mode.
        ResearchTaskManager.SetActualMemId_Async(TaskManager.ActiveTask.Id, memId)
      End If
      ' Loads the family so the document data is complete before ShowDocComment runs below.
      MeGlob.Glob1.FormOverView.GetFamFromMem(memId) ' document data is now full before calling ShowDocComment
      MeGlob.Glob1.Server.UploadServerData() 'upload changes to server
      Dim viewParam As New ViewParameter
      Dim doc As PatentMember = Nothing
      MeGlob.Glob1.FormOverView.GetMember(memId, doc)
      viewParam.Patent = New VelneZa.SipPatentMember(memId, docId, cc, docNo, kd)
      viewParam.Patent.Applicant = applicant
      viewParam.Patent.Inventor = inventor
      viewParam.Patent.Filed = filed
      ' #1/1/1# is Date.MinValue; the published date is not known at this point.
      viewParam.Patent.Published = #1/1/1#
      ' Relies on GetMember having found memId; doc is still Nothing otherwise.
      viewParam.Patent.LegalStatus = doc.LegalStatus
      viewParam.Patent.ReadStat = doc.ReadStat
      If (img IsNot Nothing) Then
        ' The view receives its own copy of the image. Passing the NoPictureImage instance itself
        ' marks the image as unavailable.
        viewParam.Image = CType(img.Clone, System.Drawing.Image)
        viewParam.IsImageVailable = Not (img Is MeGlob.Glob1.NoPictureImage)
      Else
        viewParam.Image = Nothing
        viewParam.IsImageVailable = False
      End If
      viewParam.Title = title
      viewParam.Abstract = abst
      viewParam.FullTextLG = LocalisationDb.SelectedLng.ToUpper
      viewParam.IsNotRelevant = doc.IsNotRelevant
      viewParam.IsRead = doc.IsRead
      ' The selection is passed to Process before UpdateView shows the document.
      MeGlob.Glob1.Process.SetSelPatents(MeGlob.Glob1.FormOverView.GetSelDocIds)
      MeGlob.Glob1.UpdateView(viewParam)
      MeGlob.Glob1.ShowDocComment(viewParam.Patent, True, False)
      MeGlob.Glob1.FormOverView.SetKeyWordsDocIds()
      If (MeGlob.Glob1.m_DocLinkBrowser IsNot Nothing) AndAlso (MeGlob.Glob1.m_DocLinkBrowser.Visible) Then
        MeGlob.Glob1.m_DocLinkBrowser.ShowLinks(Convert.ToInt32(docId))
      End If
      DownloadSgtRef(docId, memId)
    End If
  End Sub

  '''<summary>
  ''' downloads segments of the first doc
  ''' </summary>
  Public Sub DownloadSgtRef()
    Dim ids As Integer()
    ids = MeGlob.Glob1.FormOverView.GetSelMemIds()
    ' With nothing selected, the first member of the whole list is used instead.
    If (ids.Length = 0) Then
      ids = MeGlob.Glob1.FormOverView.GetMemIds()
    End If

    If (ids.Length > 0) Then
      Dim mem As PatentMember = Nothing
      If (MeGlob.Glob1.FormOverView.GetMember(ids(0), mem)) Then
        DownloadSgtRef(mem.DocId, ids(0))
      End If
    End If
  End Sub

  ''' <summary>
  ''' Shared by all DownloadSgtRef threads of this instance.
  ''' </summary>
  Private meClickHandler As New MultipleCallHandler

  ''' <summary>
  ''' downaload document ref segments for further analysis
  ''' </summary>
  ''' <param name="docId">document id</param>
  ''' <param name="memId">mermber id</param>
  ''' <remarks>as it turns out picture-number2 is a segment </remarks>
  Public Sub DownloadSgtRef(ByVal docId As Integer, ByVal memId As Integer)
    ' Runs on a separate thread so the result list is not blocked by the download.
    Dim thread As New Thread(Sub() THREAD_DownloadSgtRef(docId, memId))
    thread.Name = "DownloadSgtRef"
    thread.Start()
  End Sub

  Private Sub THREAD_DownloadSgtRef(ByVal docId As Integer, ByVal memId As Integer)
    Try
      ' This is used only for visual presentation and reports.
      ' Task resulution data should be downloaded from WS server with different parameters.
      If (MeGlob.Glob1.PubSgtPool.GetVisibleFormCount > 0) AndAlso meClickHandler.MayHandle(500) Then
        Dim doc As New VelneZa.DocDataDownload.Document(docId, memId, DownloadParameter.Segment)
        DataDownloader.Download(New VelneZa.DocDataDownload.Document() {doc}, "", False)
        ' A document without segment data clears the selection. A value that is not a SegmentValue
        ' leaves the selection unchanged.
        If (doc.Values.ContainsKey(DownloadParameter.Segment)) Then
          Dim val As SegmentValue = TryCast(doc.Values.Item(DownloadParameter.Segment), SegmentValue)
          If (val IsNot Nothing) Then
            If (val.SgtList.Count > 0) Then
              MeGlob.Glob1.PubSgtPool.SetSegmentSelection(val.SgtList.ToArray)
            Else
              MeGlob.Glob1.PubSgtPool.SetSegmentSelection(New Long() {})
            End If
          End If
        Else
          MeGlob.Glob1.PubSgtPool.SetSegmentSelection(New Long() {})
        End If ' has segment data or not
      End If

      ' The patent view is refreshed even when no segment download took place.
      If MeGlob.Glob1.PatentView.Visible Then
        MeGlob.Glob1.ShowPatView()
      End If

    Catch ex As Exception
      MsgBox("Error in THREAD_DownloadSgtRef: " & ex.Message, MsgBoxStyle.Critical)
    End Try
  End Sub

  Friend Sub ResultList_ResultReadStatusChanged(ByVal stat As SipResultList.ResultReadStatus)
    If (stat = SipResultList.ResultReadStatus.loadListReady) Then
      DownloadSgtRef()
      MeGlob.Glob1.Process.UpdateSelPatent()
    End If
  End Sub

  Private Sub ResultList_SubTextClick(ByVal row As SipViewRow, ByVal e As System.Windows.Forms.MouseEventArgs)
    MeGlob.Glob1.FormOverView.StopAutoPageTimer()
  End Sub

  Public Sub ResultList_CitationFieldClicked(ByVal m As PatentMember)
    Dim xmlResult As String = ""
    ' Searches citations for this one member only. No history entry is written, and a failed call
    ' is ignored without a message.
    If (MeGlob.Glob1.Server.SearchCitations(xmlResult, False, True, True, False, _
                                            31, 1, 1, New Integer() {m.MemId})) Then
      Dim newResult As SearchArea.SearchResult = SearchArea.SearchResult.Parse(xmlResult)

      ReadSearchResult(newResult)
    End If
  End Sub

  Public Sub ResLstSetPatTaskStat(ByVal m As PatentMember, ByVal ts As VelneZa.Tasks.TaskStat)
    MeGlob.Glob1.Process.SetPatentTaskStat(m, ts.ID, "", False)
    If (MeGlob.Glob1.PatentView.Visible) Then MeGlob.Glob1.PatentView.UpdateFamilyTable(True)
    MeGlob.Glob1.FormOverView.UpdateTaskStat()
    MeGlob.Glob1.FormOverView.UpdateDocCmt()
  End Sub

  ''' <summary>
  ''' shows a preview for a selected patent from the result list
  ''' </summary>
  ''' <remarks>
  ''' this isn`t suitable for keyboard scripting as it depends on
  ''' a forms handle of that selected patent perhaps make the formu
  ''' work with forms: this actually could be achieved by set method
  ''' selection of the form plus use of its seq no.
  '''</remarks>
  Public Sub ShowPatentPreView()
    Dim sels As Integer() = MeGlob.Glob1.FormOverView.GetSelMemIds
    If (sels.Length > 0) Then
      If (sels(0) > 0) Then
        MeGlob.Glob1.ShowPatView()
        System.Threading.Thread.Sleep(100)
        MeGlob.Glob1.FormOverView.ShowPatentData()
      End If
    End If
  End Sub

  ''' <summary>
  ''' let user the compare the two result sets
  ''' </summary>
  ''' <param name="resultId1">select pattern for compare containing our result id</param>
  ''' <param name="resultId2">select pattern for compare containing our result id</param>
  ''' <remarks></remarks>
  Public Function ShowCompareResultSetDialog(ByVal resultId1 As Long, ByVal resultId2 As Long) As FormCompareResultSet.ResultOp
    Using x As New FormCompareResultSet
      x.ShowDialog(MeGlob.Glob1.FormOverView)
      Return x.Op
    End Using
  End Function

  ''' <summary>
  ''' compare result sets, maybe opens dialog
  ''' </summary>
  ''' <param name="rst1"></param>
  ''' <param name="rst2"></param>
  ''' <remarks></remarks>
  Public Sub CompareResultSet(ByVal tOp As FormCompareResultSet.ResultOp, ByVal rst1 As TypeResult, ByVal rst2 As TypeResult)
    Select Case tOp
      Case FormCompareResultSet.ResultOp.none
      Case FormCompareResultSet.ResultOp.open
        LoadResultSet(rst2, "0")
      Case FormCompareResultSet.ResultOp.and
        CompareResultSet(rst1, rst2, "and")
      Case FormCompareResultSet.ResultOp.or
        CompareResultSet(rst1, rst2, "or")
      Case FormCompareResultSet.ResultOp.not1
        CompareResultSet(rst1, rst2, "not")
      Case FormCompareResultSet.ResultOp.not2
        ' not2 swaps the operands, giving rst2 NOT rst1.
        CompareResultSet(rst2, rst1, "not")
    End Select
  End Sub

  Public Sub CompareResultSet(ByVal rst1 As TypeResult, ByVal rst2 As TypeResult)
    Dim x As FormCompareResultSet.ResultOp
    x = ShowCompareResultSetDialog(rst1.Key, rst2.Key)
    CompareResultSet(x, rst1, rst2)
  End Sub

  ''' <summary>
  ''' create a result set compare based on two given result sets
  ''' and a given operator
  ''' </summary>
  ''' <param name="rst1">either an terms or boolean compare object</param>
  ''' <param name="rst2">select pattern for compare containing our result id</param>
  ''' <param name="op"></param>
  ''' <remarks></remarks>
  Public Sub CompareResultSet(ByVal rst1 As TypeResult, ByVal rst2 As TypeResult, ByVal op As String)
    Dim inCondition As String = ""
    ' Comparing a result set with itself does nothing: no server call and no history entry.
    If (rst1.Key <> rst2.Key) Then
      inCondition = ConditionMaker.CreateCompareRstCondition(rst1, rst2, op)
      RunResultSetCompare(inCondition)
    End If
  End Sub

  Public Sub RunResultSetCompare(ByVal inCondition As String)
    Dim xmlResult As String = ""
    Dim shEty As Entry.ResultCompare
    Dim rstCount As Integer = 0
    ' Added before the server call so a failure can be recorded on this entry.
    shEty = SearchHistory.Instance.AddResultCompare(inCondition)

    HideStartpage()
    MeGlob.Glob1.FormOverView.ShowWaitMessage()
    ' Any failure is reported as "no result"; the server's reply in xmlResult is not shown.
    If (MeGlob.Glob1.Server.ExecuteProcess(VelneZa.ServerObject.Type.PatentGroup, inCondition, xmlResult, rstCount, False)) Then
      Dim searchResult As SearchResult = SearchResult.Parse(xmlResult)
      ReadSearchResult(searchResult)
      shEty.FromSearchResult(searchResult.ResultSetId, searchResult.DocCount, searchResult.MemCount, searchResult.FamCount)
      SearchHistory.Instance.UpdateEty(shEty)
    Else
      Dim msg As String = LngSelect.My.Resources.strings.theComparisonBroughtNoResult
      MsgBox(msg, MsgBoxStyle.Information)
      MeGlob.Glob1.FormOverView.ShowErrorMessage(msg)
      SearchHistory.Instance.SetError(shEty, msg)
    End If

  End Sub

  ''' <summary>
  ''' loads the result set first part is the same procedure as the list manager
  ''' but some parameter names are different (no relevant)
  ''' </summary>
  ''' <param name="inRst"></param>
  ''' <param name="resStr"></param>
  ''' <param name="makeSHEntry"></param>
  ''' <param name="rstCount">server requests the result count, if we want to read here from -> to, we
  ''' need at least that number of subsequent results, in ws in ClientCore.ServereMaster.SearchMore,
  ''' the odering sgtId used for segment-oberservation must be same as in LISTMASTER.
  ''' which handles isNotRelevant/IsRead!!!</param>
  ''' <param name="srchWords"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function LoadResultSet(ByVal inRst As TypeResult, Optional ByRef resStr As String = "", Optional ByVal makeSHEntry As Boolean = False, Optional ByVal rstCount As Integer = 0, Optional ByVal srchWords As String = "") As Boolean
    Dim rstOK As Boolean = False
    Dim shEty As Entry.ResultSet = Nothing
    If (makeSHEntry) Then
      ' shEty stays Nothing without makeSHEntry; every later use is guarded by the same flag.
      shEty = SearchHistory.Instance.AddResultSet(inRst.Id, inRst.Name)
    End If
    ' SearchMore reads the server table id from MeGlob.Glob1.Search, not from Me, so this
    ' assignment is the one it uses only when this instance is MeGlob.Glob1.Search.
    serverTabId = Convert.ToInt32(inRst.Key)
    resultMaxCount = 0
    resultActCount = 0
    HideStartpage()
    ' this is currently shown in outlook area:
    MeGlob.Glob1.FormOverView.ShowWaitMessage()
    ' On success resStr holds the result xml that is parsed below; on failure it holds the server
    ' message, which is written to the history entry.
    If (SearchMore(resStr, rstCount, inRst.createUser)) Then
      Dim searchResult As SearchArea.SearchResult
      searchResult = SearchArea.SearchResult.Parse(resStr)
      ReadSearchResult(searchResult)
      SetSearchWordHightlighting(srchWords)
      If (makeSHEntry) Then
        shEty.FromSearchResult(searchResult.ResultSetId, searchResult.DocCount, searchResult.MemCount, searchResult.FamCount)
        SearchHistory.Instance.UpdateEty(shEty)
      End If
      rstOK = True
    Else
      If (makeSHEntry) Then
        SearchHistory.Instance.SetError(shEty, resStr)
      End If
      ' On failure the previous result info and list are cleared, so the view never keeps showing
      ' the old result under the new serverTabId.
      ClearResult()
      MeGlob.Glob1.FormOverView.Clear()
      MeGlob.Glob1.FormOverView.ShowEmptyMessage()
    End If

    Return (rstOK)
  End Function

#Region "Citation"
  ''' <summary>
  ''' opens the citation search
  ''' </summary>
  ''' <param name="citEty">supplied for history</param>
  ''' <param name="callFromLcl"></param>
  ''' <param name="lclSearchActive"></param>
  ''' <param name="withFam"></param>
  ''' <remarks>temporary: by-passing the UI which should call start citation search obj</remarks>
  Public Sub OpenCitationDialog(Optional ByVal citEty As SearchCitationEntry = Nothing, Optional ByVal callFromLcl As Boolean = False, Optional ByVal lclSearchActive As Boolean = False, Optional ByVal withFam As Boolean = False)
    Dim selMemi As Integer()

    ' Set before SetCitationForm, which overrides it when citEty is given.
    CType(WindowCitationSearch.Instance.DataContext, CitationSearchViewModel).GetPatentFamily = withFam

    SetCitationForm(citEty)
    If (WindowCitationSearch.Instance.ShowDialog()) Then
      selMemi = MeGlob.Glob1.FormOverView.GetSelMemIds()
      ' A call from the local side always searches all members, whatever the user chose in the
      ' dialog.
      If (callFromLcl) Then
        CType(WindowCitationSearch.Instance.DataContext, CitationSearchViewModel).OnlySel = False
      End If
      ' Selected-only with nothing selected runs no search and shows no message.
      If (selMemi.Count = 0 And CType(WindowCitationSearch.Instance.DataContext, CitationSearchViewModel).OnlySel) Then
      Else
        Try
          RunCitationSearch(selMemi)
        Catch ex As Exception
          MsgBox(ex.Message, MsgBoxStyle.OkOnly, Nothing)
        End Try
      End If
    End If
  End Sub

  ''' <summary>
  ''' this constructs from a new search condition a search entry
  ''' </summary>
  ''' <param name="memIds">full member list or the selected ones</param>
  ''' <remarks></remarks>
  Public Sub RunCitationSearch(ByVal memIds As Integer())
    Dim resultSetXML As String = ""
    Dim context As CitationSearchViewModel = WindowCitationSearch.Instance.DataContext
    ' The view model's indices are zero-based and the entry's order values one-based, e.g.
    ' SelectedIndex 0 becomes 1. SetCitationForm subtracts 1 again.
    Dim CitEty As New SearchCitationEntry(MeGlob.Glob1.Search.resultMaxCount, MeGlob.Glob1.Search.serverTabId, _
                                          context.GetCitations, context.GetCitatedBy, _
                                          context.OnlySel, context.GetPatentFamily, _
                                          context.SelMask, Convert.ToInt32(context.CitationsSelectedIndex + 1), _
                                          Convert.ToInt32(context.CitatedBySelectedIndex + 1), memIds)
    SetCitationPatList(CitEty)
    Dim shEty As Entry.CitationSearch = SearchHistory.Instance.AddCitationSearch(CitEty.XmlQuery)
    HideStartpage()
    MeGlob.Glob1.FormOverView.ShowWaitMessage()
    If (MeGlob.Glob1.Server.SearchCitations(resultSetXML, context.GetCitations, context.GetCitatedBy, _
                                            context.OnlySel, context.GetPatentFamily, context.SelMask, context.CitationsSelectedIndex + 1, _
                                            context.CitatedBySelectedIndex + 1, memIds)) Then
      Dim searchResult As SearchResult = SearchResult.Parse(resultSetXML)
      ReadSearchResult(searchResult)
      shEty.FromSearchResult(searchResult.ResultSetId, searchResult.DocCount, searchResult.MemCount, searchResult.FamCount)
      SearchHistory.Instance.UpdateEty(shEty)
    Else
      SearchHistory.Instance.SetError(shEty, resultSetXML)
      MeGlob.Glob1.FormOverView.ShowErrorMessage(resultSetXML)
    End If
  End Sub

  ''' <summary>
  ''' starts a citation search (entry must contain a member id list)
  ''' </summary>
  ''' <param name="citEty">contains the member id list and all other relevant data
  ''' if ids are added all are selected</param>
  ''' <remarks></remarks>
  Public Sub RunCitationSearch(ByVal citEty As SearchCitationEntry)
    Dim resultSetXML As String = ""
    Dim shEty As Entry.CitationSearch
    If (citEty Is Nothing) Then
      Return
    End If
    SetCitationPatList(citEty)
    shEty = SearchHistory.Instance.AddCitationSearch(citEty.XmlQuery)
    HideStartpage()
    MeGlob.Glob1.FormOverView.ShowWaitMessage()
    If (MeGlob.Glob1.Server.SearchCitations(resultSetXML, citEty.cited, citEty.citedBy, _
                                            citEty.onlySel, citEty.withFam, citEty.selMask, citEty.ordrCited, _
                                            citEty.ordrCitedBy, citEty.memIdList)) Then
      Dim searchResult As SearchArea.SearchResult = SearchArea.SearchResult.Parse(resultSetXML)
      ReadSearchResult(searchResult)
      shEty.FromSearchResult(searchResult.ResultSetId, searchResult.DocCount, searchResult.MemCount, searchResult.FamCount)
      SearchHistory.Instance.UpdateEty(shEty)
    Else
      SearchHistory.Instance.SetError(shEty, resultSetXML)
      MeGlob.Glob1.FormOverView.ShowErrorMessage(resultSetXML)
    End If
  End Sub

  Private Sub SetCitationPatList(ByVal citEty As SearchCitationEntry)
    Dim patLst As String = ""
    Dim selMemIds As Integer() = New Integer() {}
    Dim nPat As Integer = 0
    If (citEty.onlySel) Then
      selMemIds = citEty.memIdList
    Else
      selMemIds = MeGlob.Glob1.FormOverView.GetMemIds()
    End If
    For Each m As Integer In selMemIds
      Dim mem As PatentMember = Nothing
      If (MeGlob.Glob1.FormOverView.GetMember(m, mem)) Then
        nPat += 1
        patLst = patLst & mem.FullName & ", "
        ' At most five names are collected; ids not found in the overview list are skipped and not
        ' counted.
        If (nPat >= 5) Then
          Exit For
        End If
      End If
    Next
    ' Strips the trailing separator, e.g. "EP1, EP2, " becomes "EP1, EP2". The next line writes
    ' the same value again.
    citEty.PatentList = patLst.Trim().Trim(",".ToCharArray())
    citEty.PatentList = patLst.Trim().Trim(","c)
  End Sub

  Public Sub SetCitationForm(ByVal citEty As SearchCitationEntry)
    If (citEty IsNot Nothing) Then
      Dim context As CitationSearchViewModel = WindowCitationSearch.Instance.DataContext
      context.GetCitations = citEty.cited
      context.GetCitatedBy = citEty.citedBy
      context.OnlySel = citEty.onlySel
      context.GetPatentFamily = citEty.withFam
      context.SelMask = citEty.selMask
      ' Reverse of the +1 in RunCitationSearch, turning the stored one-based order back into a
      ' list index.
      context.CitationsSelectedIndex = citEty.ordrCited - 1
      context.CitatedBySelectedIndex = citEty.ordrCitedBy - 1
    End If
  End Sub

#End Region

  ''' <summary>
  ''' save/append current search result to result list
  ''' </summary>
  ''' <param name="sObj">containes save paramaters</param>
  ''' <remarks>this is firing case actions in doclist (navigation) as well as import/export for easy moving of patents</remarks>
  Public Sub SaveSearchResultSet(ByVal sObj As Search.Object)
    ' noResultAppend suppresses append, save and create alike.
    If (noResultAppend) Then Return
    ' Append needs a non-empty result. Save and create (-99) run even when resultMaxCount is 0.
    If sObj.appendResultId > 0 AndAlso resultMaxCount > 0 Then
      ResulSet.Instance.Append(sObj.appendResultId, serverTabId, resultMaxCount, VelneZa.User.Login.ActiveUser.Id)
    End If
    If sObj.saveResultId > 0 Then
      ResulSet.Instance.Save(sObj.saveResultName, serverTabId, sObj.saveResultId, resultMaxCount, VelneZa.User.Login.ActiveUser)
    End If
    If sObj.saveResultId = -99 Then
      ResulSet.Instance.AddNew(sObj.saveResultName, serverTabId, resultMaxCount, 0, False, VelneZa.User.Login.ActiveUser)
    End If
  End Sub

  ''' <summary>
  '''creates a sObj for the given result set
  ''' </summary>
  ''' <param name="idList">sorted list of server ids (currently coma separated)</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function CreateRstSearchObject(ByVal idList As String) As IxsaLix.Types.Search.Object
    Dim xmlCond As String = ConditionMaker.CreateStdResultSetCondition(idList, True)
    Return CreateSearchObject(xmlCond)
  End Function

  ''' <summary>
  ''' create a sObj for the given public segment
  ''' </summary>
  ''' <param name="sgtId"></param>
  ''' <param name="sgtName"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function CreatePubSgtSearchObject(ByVal sgtId As Long, ByVal sgtName As String) As IxsaLix.Types.Search.Object
    Dim xmlCond As String = ConditionMaker.CreatePublicSegmentCondition(sgtId, sgtName, True)
    Return CreateSearchObject(xmlCond)
  End Function

  ''' <summary>
  ''' creates a sObj which is a xmlCond
  ''' </summary>
  ''' <param name="xmlCond">a search condition which replaces levels as the whole sObj</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function CreateSearchObject(ByVal xmlCond As String) As IxsaLix.Types.Search.Object
    ' A single field at position 0 holds the whole condition, so the object is a result-type
    ' advanced search with no other levels.
    Dim sObj As New IxsaLix.Types.Search.Object
    Dim sField As New IxsaLix.Types.Search.Field
    sField.pos = 0
    sField.isSubSearch = False
    sField.op = "and"
    sField.xmlCond = xmlCond
    sObj.fields.Add(sField.pos, sField)
    sObj.type = Search.Location.Result
    sObj.version = Search.Format.Advanced
    Return sObj
  End Function

  Friend Sub PatView_MemStatChanged(ByVal memId As Integer, ByVal stat As VelneZa.SipPatentMember.ReadStatus)
    MeGlob.Glob1.FormOverView.SetMemStat(memId, stat)
  End Sub

#Region "highlighting"
  ''' <summary>
  ''' when highlighting schema is not a system property, set keywords to schema for complete highlighting
  ''' </summary>
  ''' <param name="srchWords"></param>
  ''' <remarks>for long term fix, improve structure to hide schema object from client</remarks>
  Private Sub SetSearchWordHightlighting(srchWords As String)
    ' The option defaults to True, so highlighting is updated unless the user turned it off.
    If ServerUserOptions.UserOptions.GetValBool("SetFulltextTermsToHighlighting", True, True) Then
      Dim keywordList As New List(Of String)
      ' srchWords must not be Nothing. Terms are comma-separated, trimmed, and empty or repeated
      ' ones dropped (case-sensitive), e.g. "a, b,,a" gives {"a","b"}.
      Dim words As String() = srchWords.Split(",".ToCharArray)
      For Each w As String In words
        If (w.Trim.Length > 0 AndAlso keywordList.Contains(w.Trim()) = False) Then
          keywordList.Add(w.Trim)
        End If
      Next
      ' Schema changes run on the UI thread, and the calling worker waits until they are done.
      MeGlob.Glob1.FormOverView.Invoke(New MethodInvoker(Sub() INVOKE_SetSearchWordHightlighting(keywordList.ToArray)))
    End If
  End Sub
  Private Sub INVOKE_SetSearchWordHightlighting(w As String())
    Dim tmpAutoSave As Boolean = Schema.Default.AutoSave
    ' AutoSave is turned off so the removal and the addition are not saved one by one; at most one
    ' Save follows.
    Schema.Default.AutoSave = False
    ' The previous search's terms are removed first, so only the latest search is highlighted.
    Schema.Default.RemoveSynonymsFromSearch()
    Schema.Default.AddSynonymGroup(w)
    ' If AutoSave was off it stays off, and nothing is saved.
    If (tmpAutoSave) Then
      Schema.Default.AutoSave = tmpAutoSave
      Schema.Default.Save()
    End If
  End Sub
#End Region

#Region "messages to user"
  Private Sub ShowErrorDialog(ByVal inMsg As String)
    ' A reply starting with "<" is treated as xml and its content is not shown to the user.
    If (inMsg.StartsWith("<")) Then
      MsgBox("Server returned invalid xml", MsgBoxStyle.Information, "Server Message")
    Else
      MsgBox("Server Message:" & Environment.NewLine & Environment.NewLine & inMsg, MsgBoxStyle.Information, "Server Message")
    End If
  End Sub

#End Region

  Private Function HasSubSearch(ByVal sObj As Search.Object) As Boolean
    For Each f As Search.Field In sObj.fields.Values
      If (f.isSubSearch) Then
        Return True
      End If
    Next
    Return False
  End Function

  Public Sub ShowHighlightingMenu()
    Schema.Default.ShowDialog(False, MeGlob.Glob1.FormOverView)
  End Sub

  Public Sub HideHighlightingMenu()
    Schema.Default.HideDialog()
  End Sub

  Public Sub HideStartpage()
    MeGlob.Glob1.FormOverView.HideStartPage()
  End Sub

  ''' <summary>
  ''' A visible search area gets the object loaded into the existing dialog; otherwise the dialog is
  ''' opened with it.
  ''' </summary>
  Public Sub ShowSearchFromSearchObject(ByVal inSObj As IxsaLix.Types.Search.Object) Handles m_FormSegmentDetails.OpenSearchFomSearchObj
    If (SearchObject.Visible) Then
      SearchObject.SelectAdvSearch()
      SearchAreaDialog.Default.LoadSearchObject(inSObj)
    Else
      OpenSearchDialog(False, inSObj, False)
    End If
  End Sub
#End Region
End Class
