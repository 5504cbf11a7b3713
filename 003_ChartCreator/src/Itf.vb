' Exposes one facade that starts chart, top-list, classification and server-side analyses and
' funnels their events back to callers. Each public method forwards its arguments, often in a
' different order, to one analysis object held in a field, first creating that object if the field
' is Nothing. Each object is then reused for every later call. The user handed to the constructor
' is kept in _usr: it is passed whole to the top-list and classification objects and as its Id to
' the server analyses. Every private handler re-raises an inner event as a public event of this
' class, so callers subscribe only to Itf.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Collections.Generic
Imports System.Linq
Imports IxsaLix.Types

Public Class Itf

    ''' <summary>
    ''' These four are created together with Itf, so the Nothing checks in Open and the Create
    ''' methods only build a new one if the field has been cleared. Because they are WithEvents, the
    ''' Handles clauses below stay attached to whichever instance the field holds.
    ''' </summary>
    Private WithEvents _ccCrt As New CountriesPerYearAnalise
    Private WithEvents _appPerYear As New ApplicantPerYearAnalise
    Private WithEvents _evAnlCrt As New EvaluationAnalise
    Private WithEvents _chrtCreatr As New ChartCreator

    ''' <summary>
    ''' Raised both by _ccCrt and by _topCountriesPerYear, so a subscriber cannot tell from the
    ''' event which analysis produced it.
    ''' </summary>
    Public Event CcPerYear(ByVal ccId As Integer, ByVal year As Short, ByVal svrTabId As Int64)
    Public Event Segment(ByVal segmId As Integer)
    Public Event SegmentPerYear(ByVal segmId As Integer, ByVal year As Short)
    Public Event MemPerYearSrch(ByVal year As Short, ByVal svrTabId As Int64)
    ''' <summary>
    ''' Raised both by _appPerYear and by _topApplicantsPerYear.
    ''' </summary>
    Public Event AppPerYearSrch(ByVal atId As Int64, ByVal year As Short, ByVal svrTabId As Int64)
    Public Event RsSearch(ByVal rs As String, ByVal svrTabId As Int64)
    ''' <summary>
    ''' EvalSearch and EvalPerYearSearch are each raised by both _evAnlCrt and _topEvaluation.
    ''' </summary>
    Public Event EvalSearch(ByVal eval As String, ByVal svrTabId As Int64)
    Public Event EvalPerYearSearch(ByVal eval As String, ByVal year As Short, ByVal svrTabId As Int64)

    ''' <summary>
    ''' Hands the path to the shared chart creator, which is the instance kept for all later calls.
    ''' </summary>
    Public Sub Open(ByVal pth As String)
        If Me._chrtCreatr Is Nothing Then Me._chrtCreatr = New ChartCreator
        Me._chrtCreatr.Open(pth)
    End Sub

    Public Sub CreateCcPerYearAnl(ByVal xml As String,
                                  ByVal startYear As Short,
                                  ByVal endYear As Short,
                                  ByVal ccSelLst As List(Of String),
                                  ByVal svrTabId As Int64,
                                  ByVal anlType As Analyse.CountryAnalise,
                                  ByVal isMemberbased As Boolean,
                                  ByVal dteType As Analyse.AnalyseDate)
        ' An empty country selection returns at once, without starting an analysis or raising
        ' CcPerYear.
        If ccSelLst.Count = 0 Then Exit Sub
        If Me._ccCrt Is Nothing Then Me._ccCrt = New CountriesPerYearAnalise
        ' svrTabId moves from fifth place in this signature to last place in the start call.
        Me._ccCrt.start(xml, startYear, endYear, ccSelLst, anlType, isMemberbased, dteType, svrTabId)
    End Sub

    Public Sub CreateAppPerYearAnl(ByVal xml As String,
                                   ByVal svrTabId As Int64,
                                   ByVal isMemberbased As Boolean,
                                   ByVal cummulated As Boolean,
                                   ByVal dteType As Analyse.AnalyseDate)
        If Me._appPerYear Is Nothing Then Me._appPerYear = New ApplicantPerYearAnalise
        ' Here svrTabId is passed first, ahead of the XML.
        Me._appPerYear.start(svrTabId, xml, isMemberbased, cummulated, dteType)
    End Sub

    Public Sub CreateTopEval(ByVal xml As String,
                             ByVal svrTabId As Int64,
                             ByVal yearChart As Boolean,
                             ByVal dteType As Analyse.AnalyseDate)
        If Me._evAnlCrt Is Nothing Then Me._evAnlCrt = New EvaluationAnalise
        ' The inner Start takes the year-chart flag and date type before svrTabId, which is the
        ' reverse of this method's order.
        Me._evAnlCrt.Start(xml, yearChart, dteType, svrTabId)
    End Sub

    Private Sub CcPerYearSearch(ByVal ccId As Integer, ByVal year As Short, ByVal svrTabId As Int64) Handles _ccCrt.ccPerYear
        RaiseEvent CcPerYear(ccId, year, svrTabId)
    End Sub

    ''' <summary>
    ''' _topSegments is declared in the server region and is started by CreateSegmentAnalyse. Its
    ''' segment events arrive here without a server tab id.
    ''' </summary>
    Private Sub SegmSearch(ByVal segmId As Integer) Handles _topSegments.segment
        RaiseEvent Segment(segmId)
    End Sub

    Private Sub SegmPerYearSearch(ByVal segmId As Integer, ByVal year As Short) Handles _topSegments.segmentPerYear
        RaiseEvent SegmentPerYear(segmId, year)
    End Sub

    ''' <summary>
    ''' Per-year member clicks come from the patents-per-year analysis that CreateTopPatentsPerYear
    ''' starts.
    ''' </summary>
    Private Sub MemPerYearSearch(ByVal year As Short, ByVal svrTabId As Int64) Handles _topPatentsPerYear.MemPerYear
        RaiseEvent MemPerYearSrch(year, svrTabId)
    End Sub

    Private Sub AppPerYearSearch(ByVal atId As Int64, ByVal year As Short, ByVal svrTabId As Int64) Handles _appPerYear.appPerYear
        RaiseEvent AppPerYearSrch(atId, year, svrTabId)
    End Sub

    ''' <summary>
    ''' Legal-status searches come from the analysis that CreateTopLegalStatus starts.
    ''' </summary>
    Private Sub RsSrch(ByVal rs As String, ByVal svrTabId As Int64) Handles _topLegalStatus.RsSearch
        RaiseEvent RsSearch(rs, svrTabId)
    End Sub

    Private Sub EvalSrch(ByVal eval As String, ByVal svrTabId As Int64) Handles _evAnlCrt.evalSearch
        RaiseEvent EvalSearch(eval, svrTabId)
    End Sub

    Private Sub EvalPerYearSrch(ByVal eval As String, ByVal year As Short, ByVal svrTabId As Int64) Handles _evAnlCrt.evalPerYearSearch
        RaiseEvent EvalPerYearSearch(eval, year, svrTabId)
    End Sub

#Region " top"

    ''' <summary>
    ''' These are declared without New. Each is built on its first Start call with the user stored
    ''' by the constructor.
    ''' </summary>
    Private WithEvents _topCountriesPerYear As TopCountriesPerYear
    Private WithEvents _topApplicantsPerYear As TopApplicantsPerYear

    Private WithEvents _topEvaluation As TopEvaluation

    Public Sub StartCcPerYear(ByVal svrTabId As Int64, startYear As Short, endYear As Short, anlType As Analyse.CountryAnalise, _
                              isMemberbased As Boolean, dteType As Analyse.AnalyseDate, memlst As Long())
        If Me._topCountriesPerYear Is Nothing Then Me._topCountriesPerYear = New TopCountriesPerYear(Me._usr)
        ' The Start methods take the year range first and svrTabId last.
        Me._topCountriesPerYear.Start(startYear, endYear, anlType, isMemberbased, dteType, memlst, svrTabId)
    End Sub

    Public Sub StartTopApplicantsPerYear(ByVal svrTabId As Int64, startYear As Short, endYear As Short, anlType As Analyse.ApplicantAnalise, _
                              isMemberbased As Boolean, dteType As Analyse.AnalyseDate, memlst As Long())
        If Me._topApplicantsPerYear Is Nothing Then Me._topApplicantsPerYear = New TopApplicantsPerYear(Me._usr)
        Me._topApplicantsPerYear.Start(startYear, endYear, anlType, isMemberbased, dteType, memlst, svrTabId)
    End Sub

    Public Sub StartTopEv(ByVal svrTabId As Int64,
                          ByVal treeId As Int64, ByVal isYearChart As Boolean, ByVal dteType As Analyse.AnalyseDate, ByVal memLst As Int64(),
                          ByVal startYear As Int64, ByVal endYear As Int64)
        ' StartTopEv, the two UserServer methods, GetFamYear and GetFam all share this one
        ' TopEvaluation instance, whichever of them creates it.
        If Me._topEvaluation Is Nothing Then Me._topEvaluation = New TopEvaluation(Me._usr)
        Me._topEvaluation.Start(treeId, isYearChart, dteType, memLst, startYear, endYear, svrTabId)
    End Sub

    Public Sub StartTopEvUserServer(ByVal usr As IxsaLix.Types.User, ByVal svrTabId As Int64, ByVal fam As Long())
        If Me._topEvaluation Is Nothing Then Me._topEvaluation = New TopEvaluation(Me._usr)
        Me._topEvaluation.StartUserServer(fam, svrTabId)
    End Sub

    ''' <summary>
    ''' famPrio has the same type that GetFamYear returns, so a result from GetFamYear can be passed
    ''' straight in.
    ''' </summary>
    Public Sub StartTopEvPerYearUserServer(ByVal usr As IxsaLix.Types.User, ByVal svrTabId As Int64, ByVal famPrio As Analyse.FamYear())
        If Me._topEvaluation Is Nothing Then Me._topEvaluation = New TopEvaluation(Me._usr)
        Me._topEvaluation.StartUserServerPerYear(famPrio, svrTabId)
    End Sub

    ''' <summary>
    ''' Returns the inner result synchronously. memLst defaults to Nothing and is passed on
    ''' unchanged.
    ''' </summary>
    Public Function GetFamYear(ByVal usr As IxsaLix.Types.User,
                              ByVal svrTabId As Int64,
                              ByVal treeId As Int64,
                              ByVal startYear As Short, ByVal endYear As Short, ByVal dteType As Analyse.AnalyseDate,
                              Optional ByVal memLst As Long() = Nothing) As Analyse.FamYear()
        If Me._topEvaluation Is Nothing Then Me._topEvaluation = New TopEvaluation(Me._usr)
        Return Me._topEvaluation.GetFamYear(startYear, endYear, dteType, memLst, svrTabId)
    End Function

    ''' <summary>
    ''' Returns a Long() of the same type that StartTopEvUserServer accepts as fam.
    ''' </summary>
    Public Function GetFam(ByVal usr As IxsaLix.Types.User,
                           ByVal svrTabId As Int64,
                           Optional ByVal memLst As Long() = Nothing) As Long()
        If Me._topEvaluation Is Nothing Then Me._topEvaluation = New TopEvaluation(Me._usr)
        Return Me._topEvaluation.GetFam(memLst, svrTabId)
    End Function

    Private Sub Event_CcPerYear(ByVal ccId As Integer, ByVal year As Short, ByVal svrTabId As Int64) Handles _topCountriesPerYear.ccPerYear
        RaiseEvent CcPerYear(ccId, year, svrTabId)
    End Sub

    Private Sub AppPerYrSrch(ByVal atId As Int64, ByVal year As Short, ByVal svrTabId As Int64) Handles _topApplicantsPerYear.appPerYear
        RaiseEvent AppPerYearSrch(atId, year, svrTabId)
    End Sub

    Private Sub Event_EvalSrch(ByVal eval As String, ByVal svrTabId As Int64) Handles _topEvaluation.evalSearch
        RaiseEvent EvalSearch(eval, svrTabId)
    End Sub

    Private Sub Event_EvalPerYearSrch(ByVal eval As String, ByVal year As Short, ByVal svrTabId As Int64) Handles _topEvaluation.evalPerYearSearch
        RaiseEvent EvalPerYearSearch(eval, year, svrTabId)
    End Sub

    ''' <summary>
    ''' Disposes the per-year country and applicant objects, and only if they have been created.
    ''' </summary>
    Public Sub Dispose()
        If Not Me._topCountriesPerYear Is Nothing Then Me._topCountriesPerYear.dispose()
        If Not Me._topApplicantsPerYear Is Nothing Then Me._topApplicantsPerYear.Dispose()
    End Sub

#End Region

#Region " classification"

    ''' <summary>
    ''' Both creators are built lazily with their classification type and the stored user.
    ''' </summary>
    Private WithEvents _ipcCreator As TopIpcCreator
    Private WithEvents _cpcCreator As TopCpcCreator
    ''' <summary>
    ''' Raised by both the IPC and the CPC creator with the same signature. The boolean flags are
    ''' passed on exactly as received.
    ''' </summary>
    Public Event AddIpcToSearch(ByVal ipclst As IPCSelect.IPCItem(), ByVal eclaChk As Boolean, ByVal cpcChk As Boolean, ByVal icoChk As Boolean, ByVal ipcChk As Boolean, ByVal smrtChk As Boolean)

    Public Sub CreateIpcLst(ByVal svrTabId As Int64, ByVal range As Int64)
        If Me._ipcCreator Is Nothing Then Me._ipcCreator = New TopIpcCreator(ClassificationCreator.ClassType.Ipc, Me._usr)
        ' CreateIpcLst and RefreshIpcLst differ only in the fourth argument: False here and True
        ' in the refresh. The no-member overload passes Nothing for the member list.
        Me._ipcCreator.CreateTopIpcList(svrTabId, range, Nothing, False, 0)
    End Sub

    ''' <summary>
    ''' Same as the overload above, but restricts the list to the given members.
    ''' </summary>
    Public Sub CreateIpcLst(ByVal svrTabId As Int64, ByVal range As Int64, memlst As Long())
        If Me._ipcCreator Is Nothing Then Me._ipcCreator = New TopIpcCreator(ClassificationCreator.ClassType.Ipc, Me._usr)
        Me._ipcCreator.CreateTopIpcList(svrTabId, range, memlst, False, 0)
    End Sub

    Public Sub CreateCpcLst(ByVal svrTabId As Int64, ByVal range As Int64)
        If Me._cpcCreator Is Nothing Then Me._cpcCreator = New TopCpcCreator(ClassificationCreator.ClassType.Cpc, Me._usr)
        Me._cpcCreator.CreateTopCpcList(svrTabId, range, Nothing, False, 0)
    End Sub

    ''' <summary>
    ''' Mirrors the IPC overloads, using the CPC creator.
    ''' </summary>
    Public Sub CreateCpcLst(ByVal svrTabId As Int64, ByVal range As Int64, memLst As Long())
        If Me._cpcCreator Is Nothing Then Me._cpcCreator = New TopCpcCreator(ClassificationCreator.ClassType.Cpc, Me._usr)
        Me._cpcCreator.CreateTopCpcList(svrTabId, range, memLst, False, 0)
    End Sub

    Public Sub RefreshIpcLst(ByVal svrTabId As Int64, ByVal range As Int64)
        If Me._ipcCreator Is Nothing Then Me._ipcCreator = New TopIpcCreator(ClassificationCreator.ClassType.Ipc, Me._usr)
        Me._ipcCreator.CreateTopIpcList(svrTabId, range, Nothing, True, 0)
    End Sub

    Public Sub RefreshCpcLst(ByVal svrTabId As Int64, ByVal range As Int64)
        If Me._cpcCreator Is Nothing Then Me._cpcCreator = New TopCpcCreator(ClassificationCreator.ClassType.Cpc, Me._usr)
        Me._cpcCreator.CreateTopCpcList(svrTabId, range, Nothing, True, 0)
    End Sub

    ''' <summary>
    ''' Returns False when no IPC list has been created yet, and otherwise returns the creator's own
    ''' visibility.
    ''' </summary>
    Public ReadOnly Property IpcIsVisible As Boolean
        Get
            If Me._ipcCreator Is Nothing Then Return False
            If Not Me._ipcCreator.IsVisible Then Return False
            Return True
        End Get
    End Property

    Public ReadOnly Property CpcIsVisible As Boolean
        Get
            If Me._cpcCreator Is Nothing Then Return False
            If Not Me._cpcCreator.IsVisible Then Return False
            Return True
        End Get
    End Property

    ''' <summary>
    ''' The parameter is named ipcLst, but the CPC handler below passes the same item type through
    ''' the same public event.
    ''' </summary>
    Private Sub AddToInavSearch(ByVal ipcLst As IPCSelect.IPCItem(),
                                ByVal eclaChk As Boolean,
                                ByVal cpcChk As Boolean,
                                ByVal icoChk As Boolean,
                                ByVal ipcChk As Boolean,
                                ByVal smrtChk As Boolean) Handles _ipcCreator.AddToSearch
        RaiseEvent AddIpcToSearch(ipcLst, eclaChk, cpcChk, icoChk, ipcChk, smrtChk)
    End Sub

    Private Sub AddToInavSearchCpc(ByVal ipcLst As IPCSelect.IPCItem(),
                                ByVal eclaChk As Boolean,
                                ByVal cpcChk As Boolean,
                                ByVal icoChk As Boolean,
                                ByVal ipcCk As Boolean,
                              ByVal smrtChk As Boolean) Handles _cpcCreator.AddToSearch
        RaiseEvent AddIpcToSearch(ipcLst, eclaChk, cpcChk, icoChk, ipcCk, smrtChk)
    End Sub

    ''' <summary>
    ''' Built lazily from the stored user. Their AddToSearch dictionaries are re-raised as two
    ''' separate public events, so automatic and user classifications stay distinguishable.
    ''' </summary>
    Private WithEvents _autoApplicantClassificationBuilder As TopAppBuilderAutoClass
    Private WithEvents _userApplicantClassificationBuilder As TopAppBuilderUserClass
    Public Event AddSipApplClsToSearch(ByVal lst As Dictionary(Of Integer, String))
    Public Event AddUsrApplClsToSearch(ByVal lst As Dictionary(Of Integer, String))

    Public Sub StartTopApplicantUserClassification(ByVal svrTabId As Int64)
        If Me._userApplicantClassificationBuilder Is Nothing Then Me._userApplicantClassificationBuilder = New TopAppBuilderUserClass(Me._usr)
        Me._userApplicantClassificationBuilder.Start(svrTabId)
    End Sub

    Public Sub StartTopApplicantAutomaticClassification(ByVal svrTabId As Int64)
        If Me._autoApplicantClassificationBuilder Is Nothing Then Me._autoApplicantClassificationBuilder = New TopAppBuilderAutoClass(Me._usr)
        ' The literal 100 passed here is also passed by RefreshAutoClass, so both starts behave
        ' alike.
        Me._autoApplicantClassificationBuilder.Start(svrTabId, 100)
    End Sub

    Private Sub Event_AddSipApplClsToSearch(ByVal lst As Dictionary(Of Integer, String)) Handles _autoApplicantClassificationBuilder.AddToSearch
        RaiseEvent AddSipApplClsToSearch(lst)
    End Sub

    Private Sub Event_AddUsrApplClsToSearch(ByVal lst As Dictionary(Of Integer, String)) Handles _userApplicantClassificationBuilder.AddToSearch
        RaiseEvent AddUsrApplClsToSearch(lst)
    End Sub

    ''' <summary>
    ''' Expects StartTopApplicantAutomaticClassification to have run first, because this method
    ''' calls the existing builder without creating one.
    ''' </summary>
    Public Sub RefreshAutoClass(ByVal svrTabId As Int64)
        Me._autoApplicantClassificationBuilder.Start(svrTabId, 100)
    End Sub

    ''' <summary>
    ''' Returns False until the automatic builder exists.
    ''' </summary>
    Public ReadOnly Property IsAutoClassVisible As Boolean
        Get
            If Me._autoApplicantClassificationBuilder Is Nothing Then Return False
            If Not Me._autoApplicantClassificationBuilder.isVisible Then Return False
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Expects StartTopApplicantUserClassification to have created the builder first.
    ''' </summary>
    Public Sub RefreshUserClass(ByVal svrTabId As Int64)
        Me._userApplicantClassificationBuilder.Start(svrTabId)
    End Sub

    Public ReadOnly Property IsUserClassVisible As Boolean
        Get
            If Me._userApplicantClassificationBuilder Is Nothing Then Return False
            If Not Me._userApplicantClassificationBuilder.isVisible Then Return False
            Return True
        End Get
    End Property

#End Region

#Region " server"

    ''' <summary>
    ''' Created together with Itf. The Create methods rebuild one only if its field has become
    ''' Nothing.
    ''' </summary>
    Private WithEvents _topLegalStatus As New LegalStatusAnalyse
    Private WithEvents _topPatentsPerYear As New PatentsPerYearAnalyse
    Private WithEvents _topCountries As New CountriesAnalyse
    Private WithEvents _topSegments As New SegmentAnalyse
    Private WithEvents _topClassification As New ClassificationAnalyse

    ''' <summary>
    ''' Set once by the constructor and never reassigned. Its Id is read again on every server call,
    ''' so all analyses run for the same user.
    ''' </summary>
    Private ReadOnly _usr As IxsaLix.Types.User

    ''' <summary>
    ''' Every lazily built object receives this user, so it has to be supplied before any Start or
    ''' Create call.
    ''' </summary>
    Public Sub New(ByVal usr As IxsaLix.Types.User)
        Me._usr = usr
    End Sub

    Public Sub CreateTopLegalStatus(ByVal svrTabId As Int64, ByVal isMemberbased As Boolean, Optional ByVal memLst As Int64() = Nothing)
        If Me._topLegalStatus Is Nothing Then Me._topLegalStatus = New LegalStatusAnalyse
        ' The user Id goes first, followed by the tab id, the member flag and the optional member
        ' list.
        Me._topLegalStatus.Start(Me._usr.Id, svrTabId, isMemberbased, memLst)
    End Sub

    Public Sub CreateTopPatentsPerYear(ByVal svrTabId As Int64, ByVal startYear As Int64, ByVal endYear As Int64, ByVal isMemberbased As Boolean, ByVal dteType As Analyse.AnalyseDate, Optional ByVal memLst As Int64() = Nothing)
        If Me._topPatentsPerYear Is Nothing Then Me._topPatentsPerYear = New PatentsPerYearAnalyse
        ' The optional member list is passed on as Nothing when it is omitted.
        Me._topPatentsPerYear.Start(Me._usr.Id, svrTabId, startYear, endYear, isMemberbased, dteType, memLst)
    End Sub

    Public Sub CreateTopCountries(ByVal svrTabId As Int64, ByVal anlType As Analyse.CountryAnalise, ByVal isMemberbased As Boolean, Optional ByVal memLst As Int64() = Nothing)
        If Me._topCountries Is Nothing Then Me._topCountries = New CountriesAnalyse
        Me._topCountries.Start(Me._usr.Id, svrTabId, anlType, isMemberbased, memLst)
    End Sub

    Public Sub CreateSegmentAnalyse(ByVal segmentId As Int64, ByVal startYear As Int64, ByVal endYear As Int64, ByVal withoutYears As Boolean, ByVal dateType As Analyse.AnalyseDate, ByVal asPieDiagramm As Boolean)
        If Me._topSegments Is Nothing Then Me._topSegments = New SegmentAnalyse
        ' Segment analyses take no server tab id. They are keyed only by the user Id and
        ' segmentId.
        Me._topSegments.Start(Me._usr.Id, segmentId, startYear, endYear, withoutYears, dateType, asPieDiagramm)
    End Sub

    Public Sub CreateTopIpcPerYear(ByVal isMemberbased As Boolean, ByVal startYear As Int64, ByVal endYear As Int64, ByVal isIpc As Boolean, ByVal dteType As Analyse.AnalyseDate, ByVal memLst As Long(), ByVal serverTabId As Int64)
        If Me._topClassification Is Nothing Then Me._topClassification = New ClassificationAnalyse
        ' Adds the fixed literals 0 and 100 among the caller's arguments and passes the whole user
        ' object, not just its Id.
        Me._topClassification.StartIpcPerYear(isMemberbased, startYear, endYear, isIpc, 0, dteType, 100, memLst, serverTabId, Me._usr)
    End Sub

    Public Sub CreateTopIpc(ByVal isMemberbased As Boolean, ByVal isIpc As Boolean, ByVal serverTabId As Int64, ByVal memLst As Long())
        If Me._topClassification Is Nothing Then Me._topClassification = New ClassificationAnalyse
        ' Uses the same ClassificationAnalyse instance as CreateTopIpcPerYear, with its own
        ' argument order that ends in the user and 0.
        Me._topClassification.StartIpc(isIpc, isMemberbased, 100, memLst, serverTabId, Me._usr, 0)
    End Sub

#End Region


End Class
