Public Class ServerObject

    Public Enum Type
        SBODbSearch
        SBOSearchPatList
        SBODbSearchMore = 3
        SBOPortableLogin
        BuLogic = 6
        SBODbSearchAss
        SBOChangePw = 10
        SBOGetPlannedTimes

        SBORstAppend = 16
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
        InpResearchTask

        InpProcess
        SBOSortResult = 173

        'Other
        GetClientIpAddress = 182
    End Enum
End Class
