''' <summary>
''' Holds the table of process numbers as the Type enum, plus two small types that reuse its values.
''' A member with an explicit value starts a run, and the members after it count on by one, so
''' inserting a member inside a run shifts every later number in that run. A block of second names
''' gives existing numbers another name. ServerCalls and TypeCommandId take their values from the
''' enum instead of literals, so all of them follow one table.
''' </summary>
Public Class ServerObject

    Public Enum Type
        SBODbSearch
        ''' <summary>
        ''' Implicit numbering starts at 0, so SBODbSearch is 0 and SBOSearchPatList is 1; 2 has no
        ''' name.
        ''' </summary>
        SBOSearchPatList
        SBODbSearchMore = 3
        SBOPortableLogin
        BuLogic = 6
        SBODbSearchAss
        SBOChangePw = 10
        SBOGetPlannedTimes

        SBORstAppend = 16
        ''' <summary>
        ''' SBORstOverview through SBORstPublishInfo count on from 16 as 17 to 21. SBORstRename and
        ''' InAction follow SBORstSave as 24 and 25.
        ''' </summary>
        SBORstOverview
        SBORstPublish
        SBORstPublishAddUsr
        SBORstPublishChkUsr
        SBORstPublishInfo
        SBORstSave = 23
        SBORstRename
        InAction

        InpTaskItems = 31

        InGetSgtTree = 50
        ''' <summary>
        ''' Counts on to 51, the number its second name Process_51_AssignsMemIdToFamList also
        ''' carries. Likewise, InDeassignFam is set to 63 to match its second name.
        ''' </summary>
        InSetFamSgt
        InAddSgtTree = 55
        InCmt = 58
        InGetAdminInfo = 61
        InDeassignFam = 63
        InDropSegment
        InSetSgtPms = 66
        InSetUser
        InSetGroup
        InSetUserToGroup
        InSgtDetail = 75
        InNtfyOnSgtAss
        SBORef = 79
        InSetFields = 81
        InSetRstToSgt = 101
        ''' <summary>
        ''' Counts on from InSetRstToSgt, so SBOUpdate50 is 102, and the run continues to
        ''' InpWorkFlowHistory at 107.
        ''' </summary>
        SBOUpdate50
        SBOUpdDwnldBib
        SBOUpdDwnldFamPre
        SBOLogout
        SBORstRemove
        InpWorkFlowHistory
        InCopySgtGrp = 110
        InRenameSgtGrp
        SBOSearchHistory = 114
        SBOGetWordList
        InAdditionalField
        SBORequestManager
        InGlobalSearch6
        InSgtTreeToSvrTab
        SBORstCompare = 121
        SBODownloadCSV
        SBOPatNumSearch = 124
        InDocComment = 127
        SBOGetDocData
        SBOGetNetworkInfo
        SBOTranslateFullText
        SBOUserOptions = 132
        SBONetworkOptions
        InAddFldNew
        SBODocumentLink
        SBOAssCls
        AnlTopCc = 138
        ''' <summary>
        ''' AnlTopSegmAnl is 139; the run started by AnlTopCc at 138 ends at NetworkLogo, 147.
        ''' </summary>
        AnlTopSegmAnl
        AnlTopMemPerYear
        AnlTopApp
        AnlGraphAppPerYear
        SBOSemantikSearch
        AnlTopEv
        AnlTopRs
        UserAss
        NetworkLogo

        'Statistic
        AnlTopIpcNew = 152
        InCopySgtTree = 154
        InMembasedSgt

        ''' <summary>
        ''' Declared after InMembasedSgt (155) but set explicitly to 153, between AnlTopIpcNew and
        ''' InCopySgtTree. Declaration order does not matter when the value is given.
        ''' </summary>
        sbosipassStandard = 153

        'Error Reporting
        InErrorReport = 157

        'SegmentLinkBrowser
        SBOSegmentLinkBrowser = 159

        'Help Link
        HelpLink = 161

        'Projects
        InpProject

        'Advanced Evaluation
        AdvancedEvaluation

        'GetPatentInfo
        SBOGetPatentInfo

        'DocCmt
        InpDocCmt

        'SrchHstr
        InpSrchHstr = 167

        'Network and Group Management
        NetworkGroupManager

        'Task
        InpTask
        ''' <summary>
        ''' Counts on from InpSrchHstr at 167: NetworkGroupManager is 168, InpTask 169, this member
        ''' 170 and InpProcess 171.
        ''' </summary>
        InpResearchTask

        InpProcess
        SBOSortResult = 173

        'Other
        GetClientIpAddress = 182

        'Second names of the processes above, as their callers write them
        AccintSuClsPYr = AnlTopIpcNew
        ''' <summary>
        ''' Each second name takes its target's number, so both names send the same process. Since
        ''' several names may share one value, converting such a value back to text can yield any of
        ''' them. For example, AccintSuLegalstate is AnlTopRs, which counts on from AnlTopEv (144)
        ''' to 145.
        ''' </summary>
        AccintSuLegalstate = AnlTopRs
        AccintSuPPerYr = AnlTopMemPerYear
        ActionItemGlobals = InpWorkFlowHistory
        AddressBook = NetworkGroupManager
        AdvEvaluation = AdvancedEvaluation
        CreateSvrTabFromSgt = InSgtTreeToSvrTab
        DataBaseSrv = SBOSegmentLinkBrowser
        Desktop_Login_UserPwd = SBOPortableLogin
        DocumentLinkVirtual = SBODocumentLink
        DoSql = InDocComment
        DownloadProc = SBODownloadCSV
        ErrorReport = InErrorReport
        ExecSearchPatNmbrLst = SBOSearchPatList
        ExecSearchPatNmbrLstWithAddFam = SBOPatNumSearch
        ExistingUsers = SBORstPublishChkUsr
        free_important_17 = SBORstOverview
        Get_ServerDownTime_WebService = SBOGetPlannedTimes
        getAddFldVal = InAddFldNew
        GetClientIP = GetClientIpAddress
        getCommentList = InDocComment
        GetCount = InGetSgtTree
        getDocCmtStat = InDocComment
        GetNetworkLogo = NetworkLogo
        GetPatent = SBOGetDocData
        GetResPubUser = SBORstPublishInfo
        GetServerDownTimes = SBOGetPlannedTimes
        GETTOPCOUNTRYS = AnlTopCc
        GETTOPSEGMENTS = AnlTopSegmAnl
        HelpLinks = HelpLink
        InavWordListCreate = SBOGetWordList
        InChangePw = SBOChangePw
        InChangeSgt = InSgtDetail
        InCopySgt = InCopySgtTree
        InDelSgtTree = InDropSegment
        InLogout = SBOLogout
        InSetNtfy = InNtfyOnSgtAss
        jLinkSbox = InGlobalSearch6
        Link = SBONetworkOptions
        MULTI_REQ_SVR_OBJ = SBORequestManager
        PatentGroup = SBORstCompare
        Patents = SBOGetPatentInfo
        PN_DOC_DOWNLOAD_SEGMENTS = SBOGetDocData
        Process_51_AssignsMemIdToFamList = InSetFamSgt
        Process_63_DeAssignsMemIdsFromMemList = InDeassignFam
        RemoveResulSet = SBORstRemove
        resultAppend = SBORstAppend
        ResultHeaderList = SBORstOverview
        ResultListRename = SBORstRename
        results = SBORstRemove
        resultSave = SBORstSave
        ResultSetAppend = SBORstAppend
        resultSetRename = SBORstRename
        ResultSetSave = SBORstSave
        resultsget = SBORstOverview
        SBODbAnalyse = AnlTopEv
        SBOPortableHistory = SBOSearchHistory
        Search = InGlobalSearch6
        SearchCitations = SBORef
        SearchHistory = SBOSearchHistory
        SearchMore = SBODbSearchMore
        session_ExecuteInav = SBODbSearch
        SetMemstatList = InAdditionalField
        sip_ass = sbosipassStandard
        SIP_CLEVER_SEARCH = SBOSemantikSearch
        SipMemCmt = InCmt
        SipServerClassification = SBOAssCls
        SipServerController = InGetSgtTree
        SipSgt = InGetSgtTree
        subServer = AdvancedEvaluation
        textsearch = SBODbSearchAss
        user_GetInfosByNames = SBORstPublishChkUsr

        'Numbers that no caller shows: free numbers
        InGetUseridBySession = 183
        ''' <summary>
        ''' InGetUseridBySession needs its explicit 183. Without it, the count would continue from
        ''' user_GetInfosByNames (20) and give 21, clashing with SBORstPublishInfo. PatFam through
        ''' UserConfig then run from 184 to 189.
        ''' </summary>
        PatFam
        SBOUploadPatents
        searchreq
        Sql
        SRV_ExplainQuery
        UserConfig
    End Enum
End Class

''' <summary>
''' The processes that RequestManager batches, named by their job.
''' </summary>
Public Enum ServerCalls
    ''' <summary>
    ''' Each entry copies a Type value, so GetDocCmts is 127, the same number as DoSql,
    ''' getCommentList and getDocCmtStat.
    ''' </summary>
    GetDocCmts = ServerObject.Type.InDocComment
    GetFamAnnotation = ServerObject.Type.InCmt
    GetFieldValues = ServerObject.Type.InAddFldNew
End Enum

''' <summary>
''' Process numbers sent through IMessageComp.ExecuteProcess directly.
''' </summary>
Public NotInheritable Class TypeCommandId
    ''' <summary>
    ''' The constant is 6, BuLogic's value, fixed at compile time from the enum.
    ''' </summary>
    Public Const COMMAND_ID_GET_OBJECT As Integer = ServerObject.Type.BuLogic
End Class
