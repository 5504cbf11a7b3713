' Builds XML request documents with Common.Data.XML.Manager and sends them to the server through
' one ExecuteProcess wrapper, which uploads the current user options before calling
' VelneZa.SimpleInterface.ExecuteProcess. Patent-number searches, search continuation and citation
' searches pass their request through AddInfoValues, which appends shared "info", "select" and
' "par" tables. Downloads and server-table creation build their own single "info" row instead.
' Active project, task and process ids are added only when the matching manager has one set.
' Failure is reported two ways: a False return, and a non-zero return code that turns the server
' output into an exception.
Imports Common.Data.XML
Imports INavOptions

Public Class ServerCommunicator

#Region "Shared Variables"

  Public Event ProcessExecuted(ByVal procNo As Long, ByVal requestXml As String, ByVal resultXml As String, ByVal success As Boolean)
  Dim ntwOpt As VelneZa.ServerNetworkOptions = Nothing

#End Region ' Shared Variables

#Region "Functions"

  ''' <summary>
  ''' Every server call in this class goes through here, so user options are uploaded before each
  ''' request. The server output comes back in outResult, the server's code in retCode, and the
  ''' Boolean is the SimpleInterface result.
  ''' </summary>
  Public Function ExecuteProcess(ByVal procNo As VelneZa.ServerObject.Type, ByVal inXML As String, ByRef outResult As String, ByRef retCode As Integer, Optional ByVal noMsg As Boolean = False) As Boolean
    VelneZa.ServerUserOptions.UserOptions.Upload()

    Return VelneZa.SimpleInterface.ExecuteProcess(procNo, inXML, outResult, retCode, False, False)
  End Function

  ''' <summary>
  ''' Same as calling the overload below with searchOptions 0, which selects ExecSearchPatNmbrLst.
  ''' </summary>
  Public Function ExecutePatNoSearch(ByVal inXML As String, ByRef outResult As String) As Boolean
    Return ExecutePatNoSearch(inXML, 0, outResult)
  End Function

  ''' <summary>
  ''' Only 0 keeps the plain patent number list search; any other value, such as 1 or -1, selects
  ''' the variant with added family. The return code is discarded here, so only the Boolean reports
  ''' failure.
  ''' </summary>
  Public Function ExecutePatNoSearch(ByVal inXML As String, ByVal searchOptions As Integer, ByRef outResult As String) As Boolean
    Dim procId As VelneZa.ServerObject.Type = CType(0, VelneZa.ServerObject.Type)
    If searchOptions = 0 Then
      procId = VelneZa.ServerObject.Type.ExecSearchPatNmbrLst
    Else
      procId = VelneZa.ServerObject.Type.ExecSearchPatNmbrLstWithAddFam
    End If
    Dim retCode As Integer = 0
    Return ExecuteProcess(procId, AddInfoValues(inXML), outResult, retCode)
  End Function

  ''' <summary>
  ''' Calls DownloadCSV with no extra fields, no document id, an empty separator and no Excel link,
  ''' but with onlyDocnoLst set, so only the document-number list is requested. The second overload
  ''' does the same for explicit member ids.
  ''' </summary>
  Public Function DownloadDocNoLst(ByVal svrTabId As Long, ByVal asTxt As Boolean) As String
    Return DownloadCSV(svrTabId, False, False, "", False, "", True, asTxt)
  End Function

  Public Function DownloadDocNoLst(ByVal mIds As Integer(), ByVal asTxt As Boolean) As String
    Return DownloadCSV(mIds, False, False, "", False, "", True, asTxt)
  End Function

  ''' <summary>
  ''' Requests the complete result of a server table (complRes True) for the active user and returns
  ''' the server output unchanged. A False call shows a message box and returns an empty string. A
  ''' non-zero retCode throws instead; if both happen, the exception message is empty because outStr
  ''' was already cleared.
  ''' </summary>
  Public Function DownloadCSV(ByVal svrTabId As Long, ByVal includeAddFld As Boolean, ByVal includeDocId As Boolean, ByVal strSep As String, ByVal excelLink As Boolean, ByVal excelLinkStr As String, ByVal onlyDocnoLst As Boolean, ByVal asTxtFormat As Boolean) As String
    Dim xMgr As New Common.Data.XML.Manager
    Dim outStr As String = ""
    xMgr.AddTable("info")
    xMgr.AddNew()
    xMgr.ValBool("complRes") = True
    ' An active user must exist, since its Id is read without a check.
    xMgr.ValNum("usrId") = VelneZa.User.Login.ActiveUser.Id
    xMgr.ValNum("svrTabId") = svrTabId
    xMgr.ValStr("separator") = strSep
    xMgr.ValBool("addfld") = includeAddFld
    xMgr.ValBool("docid") = includeDocId
    xMgr.ValStr("excellink") = excelLinkStr
    xMgr.ValBool("appendexcellink") = excelLink
    xMgr.ValBool("onlyDocnoLst") = onlyDocnoLst
    xMgr.ValBool("asTxtFormat") = asTxtFormat

    Dim retCode As Integer = 0
    If ExecuteProcess(VelneZa.ServerObject.Type.DownloadProc, xMgr.Source, outStr, retCode) = False Then
      MsgBox("Error in function DownloadCSV: Download failed: " & outStr)
      outStr = ""
    End If
    If retCode <> 0 Then
      Throw New Exception(outStr)
    End If
    Return outStr
  End Function

  ''' <summary>
  ''' Partial download: complRes is False and no svrTabId is sent; members are listed in a memlist
  ''' table instead. Error handling matches the server-table overload.
  ''' </summary>
  Public Function DownloadCSV(ByVal mIds As Integer(), ByVal includeAddFld As Boolean, ByVal includeDocId As Boolean, ByVal strSep As String, ByVal excelLink As Boolean, ByVal excelLinkStr As String, ByVal onlyDocnoLst As Boolean, ByVal asTxtFormat As Boolean) As String
    Dim xMgr As New Common.Data.XML.Manager
    Dim outStr As String = ""

    xMgr.AddTable("info")
    xMgr.AddNew()
    xMgr.ValBool("complRes") = False
    xMgr.ValStr("separator") = strSep
    xMgr.ValNum("usrId") = VelneZa.User.Login.ActiveUser.Id
    xMgr.ValBool("addfld") = includeAddFld
    xMgr.ValBool("docid") = includeDocId
    xMgr.ValStr("excellink") = excelLinkStr
    xMgr.ValBool("appendexcellink") = excelLink
    xMgr.ValBool("onlyDocnoLst") = onlyDocnoLst
    xMgr.ValBool("asTxtFormat") = asTxtFormat
    xMgr.AddTable("memlist")
    ' Adds one memlist row per array element, e.g. mIds {5, 9} gives rows mid=5 and mid=9. An
    ' empty array leaves memlist without rows.
    For Each i As Long In mIds
      xMgr.AddNew()
      xMgr.ValNum("mid") = i
    Next
    Dim retCode As Integer = 0
    If ExecuteProcess(VelneZa.ServerObject.Type.DownloadProc, xMgr.Source, outStr, retCode) = False Then
      MsgBox("Error in function DownloadCSV: Download failed: " & outStr)
      outStr = ""
    End If
    If retCode <> 0 Then
      Throw New Exception(outStr)
    End If
    Return outStr
  End Function

  ''' <summary>
  ''' Asks the server to build a server table from a segment id, sending action 2 with the family
  ''' and member-based flags. On a False result it returns an empty string without a message box,
  ''' unlike DownloadCSV. A non-zero retCode throws with the server output.
  ''' </summary>
  Public Function GetSvrTabFromSgt(ByVal sgtId As Long, ByVal withWholeFam As Boolean, ByVal isMemBased As Boolean) As String
    Dim xMgr As New Common.Data.XML.Manager
    Dim outStr As String = ""

    xMgr.AddTable("info")
    xMgr.AddNew()
    xMgr.ValNum("sgtId") = sgtId
    xMgr.ValNum("action") = 2
    xMgr.ValBool("wholeFam") = withWholeFam
    xMgr.ValBool("isMemBased") = isMemBased

    If VelneZa.Projects.ProjectManager.ActiveProject IsNot Nothing Then
      xMgr.ValNum("prjId") = VelneZa.Projects.ProjectManager.ActiveProject.Id
    End If
    If VelneZa.Tasks.TaskManager.ActiveTask IsNot Nothing Then
      xMgr.ValNum("taskId") = VelneZa.Tasks.TaskManager.ActiveTask.Id
    End If
    If VelneZa.Processes.ProcessManager.ActiveProcess IsNot Nothing Then
      xMgr.ValNum("procId") = VelneZa.Processes.ProcessManager.ActiveProcess.Id
    End If

    Dim retCode As Integer = 0
    If ExecuteProcess(VelneZa.ServerObject.Type.CreateSvrTabFromSgt, xMgr.Source, outStr, retCode) = False Then
      outStr = ""
    End If
    If retCode <> 0 Then
      Throw New Exception(outStr)
    End If
    Return outStr
  End Function

  Public Sub UploadServerData()
    UploadOptions()
  End Sub

  Public Sub UploadOptions()
    VelneZa.ServerUserOptions.UserOptions.Upload()
  End Sub

  ''' <summary>
  ''' Requests the next batch of results for the global server table. For example, with
  ''' resultActCount 50 and inResultCount 100, the row carries min 50 and cnt 100, and because 100 ≥
  ''' 51, image and abst are False.
  ''' </summary>
  Public Function SearchMore(ByVal inResultCount As Long, ByRef resStr As String, Optional ByVal svrCreateUser As Long = 0, Optional ByVal noMsg As Boolean = False) As Boolean
    UploadServerData()
    Dim xMgr As New Common.Data.XML.Manager
    Dim retStr As String = ""
    xMgr.AddTable("par")
    xMgr.AddNew()
    xMgr.ValNum("min") = MeGlob.Glob1.Search.resultActCount
    xMgr.ValNum("cnt") = inResultCount
    xMgr.ValNum("svrtabid") = MeGlob.Glob1.Search.serverTabId
    xMgr.ValNum("svrCreateUser") = svrCreateUser
    xMgr.Value("language") = InavUserIni.Instance.Language
    xMgr.ValBool("content") = True
    xMgr.ValNum("sgtid") = VelneZa.SegmentModel.SelectedSgtId
    If VelneZa.Projects.ProjectManager.ActiveProject IsNot Nothing Then
      xMgr.ValNum("prjId") = VelneZa.Projects.ProjectManager.ActiveProject.Id
    End If
    If VelneZa.Tasks.TaskManager.ActiveTask IsNot Nothing Then
      xMgr.ValNum("taskId") = VelneZa.Tasks.TaskManager.ActiveTask.Id
    End If
    If VelneZa.Processes.ProcessManager.ActiveProcess IsNot Nothing Then
      xMgr.ValNum("procId") = VelneZa.Processes.ProcessManager.ActiveProcess.Id
    End If
    ' Below 51, image and abst are left out of this par row, but AddInfoValues still writes them
    ' as False in its own info row.
    If inResultCount >= 51 Then
      xMgr.ValBool("image") = False
      xMgr.ValBool("abst") = False
    End If
    ' retStr holds the enriched request here, not a result.
    retStr = AddInfoValues(xMgr.Source)

    StatusViewer.Instance.SetText("Searching . . . (next " & inResultCount & " patents)", True, StatusViewer.typeStat.status, 0)
    Dim retCode As Integer = 0
    ' The status text is set before this call and cleared once it returns.
    Dim tmpRes As Boolean = ExecuteProcess(VelneZa.ServerObject.Type.SearchMore, retStr, resStr, retCode, noMsg)
    StatusViewer.Instance.ClearText()
    Return tmpRes
  End Function

  ''' <summary>
  ''' Note the key mapping: cited fills "cition", citedBy fills "cited", ordrCited fills
  ''' "ordrCitation" and ordrCitedBy fills "ordrCited". The result count comes from the global
  ''' resultMaxCount.
  ''' </summary>
  Public Function SearchCitations(ByRef resStr As String, ByVal cited As Boolean, ByVal citedBy As Boolean, ByVal onlySel As Boolean, ByVal withFam As Boolean, ByVal selMask As Long,
                                  ByVal ordrCited As Long, ByVal ordrCitedBy As Long, ByVal selMemCol As Integer()) As Boolean

    Dim xMgr As New Common.Data.XML.Manager
    Dim retStr As String = ""
    xMgr.AddTable("par")
    xMgr.AddNew()
    xMgr.ValNum("usrid") = VelneZa.User.Login.ActiveUser.Id
    xMgr.ValNum("citcnt") = MeGlob.Glob1.Search.resultMaxCount
    ' svrtabid is sent as a string here, while SearchMore sends it as a number.
    xMgr.ValStr("svrtabid") = MeGlob.Glob1.Search.serverTabId.ToString
    xMgr.ValBool("extrst") = True
    xMgr.ValNum("ordrCitation") = ordrCited
    xMgr.ValNum("ordrCited") = ordrCitedBy
    xMgr.ValNum("selmask") = selMask
    xMgr.ValBool("staticresult") = True

    If VelneZa.Projects.ProjectManager.ActiveProject IsNot Nothing Then
      xMgr.ValNum("prjId") = VelneZa.Projects.ProjectManager.ActiveProject.Id
    End If
    If VelneZa.Tasks.TaskManager.ActiveTask IsNot Nothing Then
      xMgr.ValNum("taskId") = VelneZa.Tasks.TaskManager.ActiveTask.Id
    End If
    If VelneZa.Processes.ProcessManager.ActiveProcess IsNot Nothing Then
      xMgr.ValNum("procId") = VelneZa.Processes.ProcessManager.ActiveProcess.Id
    End If

    ' Each flag is written as an explicit True or False, so the par row always carries all four
    ' keys.
    If cited = False Then
      xMgr.ValBool("cition") = False
    Else
      xMgr.ValBool("cition") = True
    End If
    If citedBy = False Then
      xMgr.ValBool("cited") = False
    Else
      xMgr.ValBool("cited") = True
    End If
    If withFam = False Then
      xMgr.ValBool("fam") = False
    Else
      xMgr.ValBool("fam") = True
    End If
    If onlySel = False Then
      xMgr.ValBool("sel") = False
    Else
      xMgr.ValBool("sel") = True
    End If
    ' The selMemId table is added even when onlySel is False and then stays empty. selMemCol is
    ' only enumerated when onlySel is True, so it may be Nothing otherwise.
    xMgr.AddTable("selMemId")
    If onlySel Then
      For Each memId As Long In selMemCol
        xMgr.AddNew()
        xMgr.ValNum("m") = memId
      Next
    End If

    retStr = AddInfoValues(xMgr.Source)


    StatusViewer.Instance.SetText("Searching Citations. . .", True, StatusViewer.typeStat.status, 0)
    Dim retCode As Integer = 0
    Dim tres = ExecuteProcess(VelneZa.ServerObject.Type.SearchCitations, retStr, resStr, retCode)
    ' A non-zero code throws before ClearText, so on that path the status text stays set.
    If retCode <> 0 Then
      Throw New Exception(resStr)
    End If
    StatusViewer.Instance.ClearText()
    Return tres
  End Function

  ''' <summary>
  ''' Appends the common search settings to a request and returns the combined XML. If inStr does
  ''' not parse as valid, the input is discarded and only these settings are sent.
  ''' </summary>
  Private Function AddInfoValues(ByVal inStr As String, Optional ByVal isSubSearch As Boolean = False, Optional ByVal citOptions As String = "") As String
    Dim xMgr As New Common.Data.XML.Manager
    xMgr.Source = inStr
    If xMgr.IsValid = False Then
      xMgr = New Common.Data.XML.Manager
    End If

    xMgr.AddTable("info")
    xMgr.AddNew()
    xMgr.ValBool("nsts") = False
    xMgr.ValBool("extrst") = True
    xMgr.ValBool("content") = True
    xMgr.ValBool("image") = False
    xMgr.ValBool("abst") = False
    xMgr.ValBool("staticresult") = True
    xMgr.ValBool("isSubSearch") = isSubSearch

    If VelneZa.Projects.ProjectManager.ActiveProject IsNot Nothing Then
      xMgr.ValNum("prjId") = VelneZa.Projects.ProjectManager.ActiveProject.Id
    End If
    If VelneZa.Tasks.TaskManager.ActiveTask IsNot Nothing Then
      xMgr.ValNum("taskId") = VelneZa.Tasks.TaskManager.ActiveTask.Id
    End If

    If VelneZa.Processes.ProcessManager.ActiveProcess IsNot Nothing Then
      xMgr.ValNum("procId") = VelneZa.Processes.ProcessManager.ActiveProcess.Id
    End If
    ' A leading "0:" or "1:" is removed, e.g. "1:abc" becomes "abc". Other values pass unchanged,
    ' and the default gives an empty citoptions.
    If citOptions.StartsWith("0:") Or citOptions.StartsWith("1:") Then
      citOptions = citOptions.Substring(2)
    End If
    xMgr.ValStr("citoptions") = citOptions

    xMgr.Value("language") = InavUserIni.Instance.Language

    ' Adds nine select rows, one per field name, in this order.
    xMgr.AddTable("select")
    xMgr.AddNew()
    xMgr.Value("val") = "famid"
    xMgr.AddNew()
    xMgr.Value("val") = "memid"
    xMgr.AddNew()
    xMgr.Value("val") = "cc"
    xMgr.AddNew()
    xMgr.Value("val") = "docno"
    xMgr.AddNew()
    xMgr.Value("val") = "mufiled"
    xMgr.AddNew()
    xMgr.Value("val") = "muvsn"
    xMgr.AddNew()
    xMgr.Value("val") = "mutitle"
    xMgr.AddNew()
    xMgr.Value("val") = "muass"
    xMgr.AddNew()
    xMgr.Value("val") = "muinv"

    xMgr.AddTable("par")
    xMgr.AddNew()
    ' The first-page count comes from the global FIRST_RES_CNT.
    xMgr.Value("cnt") = MeGlob.Glob1.FIRST_RES_CNT

    Return xMgr.Source
  End Function

#End Region 'Functions
#Region "Public Events"

#End Region

End Class
