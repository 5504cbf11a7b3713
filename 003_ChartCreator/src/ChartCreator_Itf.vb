' Acts as a single front for the chart and analysis builders: each public Create, Start, Get or
' Refresh call passes its arguments on to one builder object, reordering them to fit that
' builder's own signature. Each builder lives in a WithEvents field and is reused across calls.
' Some are built in the constructor; the rest are built on first use when the field is Nothing.
' When a builder raises an event, the matching Handles method re-raises it as one of this class's
' public events, so a caller subscribes here once instead of on every builder.
Imports VelneZa.Analyse



Public Class ChartCreator_Itf

    ''' <summary>
    ''' Builds nine builders up front. Assigning a WithEvents field is what attaches its Handles
    ''' methods, so events from these builders reach subscribers even before the first Create call.
    ''' </summary>
    Public Sub New()
        _ccCrt = New CountriesPerYearAnalise()
        _appPerYear = New ApplicantPerYearAnalise()
        _evAnlCrt = New EvaluationAnalise()
        _chrtCreatr = New ChartCreator()
        _topLegalStatus = New LegalStatusAnalyse()
        _topPatentsPerYear = New PatentsPerYearAnalyse()
        _topCountries = New CountriesAnalyse()
        _topSegments = New SegmentAnalyse()
        _topClassification = New ClassificationAnalyse
    End Sub

    Private WithEvents _ccCrt As CountriesPerYearAnalise
    Private WithEvents _appPerYear As ApplicantPerYearAnalise
    Private WithEvents _evAnlCrt As EvaluationAnalise
    Private WithEvents _chrtCreatr As ChartCreator

    ''' <summary>
    ''' Public events that callers subscribe to. Several builders can feed the same event; for
    ''' example, CcPerYear is raised for both _ccCrt and _topCountriesPerYear, and its arguments do
    ''' not say which one raised it.
    ''' </summary>
    Public Event CcPerYear(ccId As Integer, year As Int16, svrTabId As Long)
    Public Event Segment(segmId As Integer)
    Public Event SegmentPerYear(segmId As Integer, year As Int16)
    Public Event MemPerYearSrch(year As Int16, svrTabId As Long)
    Public Event AppPerYearSrch(atId As Long, year As Int16, svrTabId As Long)
    Public Event RsSearch(rs As String, svrTabId As Long)
    Public Event EvalSearch(eval As String, svrTabId As Long)
    Public Event EvalPerYearSearch(eval As String, year As Int16, svrTabId As Long)

    ''' <summary>
    ''' Recreates the chart creator if it is Nothing, then passes the path straight to its Open
    ''' method.
    ''' </summary>
    Public Sub Open(pth As String)
        If _chrtCreatr Is Nothing Then _chrtCreatr = New ChartCreator()
        _chrtCreatr.Open(pth)
    End Sub

    Public Sub CreateCcPerYearAnl(xml As String, startYear As Int16, endYear As Int16, ccSelLst As List(Of String), svrTabId As Long, anlType As CountryAnalise, IsMemberbased As Boolean, dteType As AnalyseDate)
        ' An empty country selection returns early, so no analysis starts and no CcPerYear event
        ' can follow from this call.
        If ccSelLst.Count = 0 Then Exit Sub
        If _ccCrt Is Nothing Then _ccCrt = New CountriesPerYearAnalise()
        ' svrTabId moves from fourth position to last here, after dteType, to match the builder's
        ' own parameter order.
        _ccCrt.start(xml, startYear, endYear, ccSelLst, anlType, IsMemberbased, dteType, svrTabId)
    End Sub

    Public Sub CreateAppPerYearAnl(xml As String, svrtabId As Long, isMemberbased As Boolean, cummulated As Boolean, dteType As AnalyseDate, isUserAss As Boolean)
        If _appPerYear Is Nothing Then _appPerYear = New ApplicantPerYearAnalise()
        ' The server tab id comes first in this builder's Start, ahead of the XML.
        _appPerYear.start(svrtabId, xml, isMemberbased, cummulated, dteType)
    End Sub

    Public Sub CreateTopEval(xml As String, svrTabId As Long, yearChart As Boolean, dteType As AnalyseDate)
        If _evAnlCrt Is Nothing Then _evAnlCrt = New EvaluationAnalise()
        ' yearChart and dteType are forwarded ahead of the server tab id.
        _evAnlCrt.Start(xml, yearChart, dteType, svrTabId)
    End Sub

    ''' <summary>
    ''' Re-raises the country-per-year event from _ccCrt unchanged, keeping the same three
    ''' arguments.
    ''' </summary>
    Private Sub CcPerYearSearch(ccId As Integer, year As Int16, svrTabId As Long) Handles _ccCrt.ccPerYear
        RaiseEvent CcPerYear(ccId, year, svrTabId)
    End Sub

    ''' <summary>
    ''' Both segment events come from _topSegments, which CreateSegmentAnalyse starts; they carry no
    ''' server tab id.
    ''' </summary>
    Private Sub SegmSearch(segmId As Integer) Handles _topSegments.segment
        RaiseEvent Segment(segmId)
    End Sub
    Private Sub SegmPerYearSearch(segmId As Integer, year As Int16) Handles _topSegments.segmentPerYear
        RaiseEvent SegmentPerYear(segmId, year)
    End Sub


    ''' <summary>
    ''' The per-year member search event comes from the patents-per-year analysis.
    ''' </summary>
    Private Sub MemPerYearSearch(year As Int16, svrTabId As Long) Handles _topPatentsPerYear.MemPerYear
        RaiseEvent MemPerYearSrch(year, svrTabId)
    End Sub


    Private Sub AppPerYearSearch(atId As Long, year As Int16, svrTabId As Long) Handles _appPerYear.appPerYear
        RaiseEvent AppPerYearSrch(atId, year, svrTabId)
    End Sub


    ''' <summary>
    ''' Passes the legal status value from _topLegalStatus on under the public RsSearch event.
    ''' </summary>
    Private Sub RsSrch(rs As String, svrTabId As Long) Handles _topLegalStatus.RsSearch
        RaiseEvent RsSearch(rs, svrTabId)
    End Sub


    ''' <summary>
    ''' _evAnlCrt and _topEvaluation both feed EvalSearch and EvalPerYearSearch.
    ''' </summary>
    Private Sub EvalSrch(eval As String, svrtabId As Long) Handles _evAnlCrt.evalSearch
        RaiseEvent EvalSearch(eval, svrtabId)
    End Sub

    Private Sub EvalPerYearSrch(eval As String, year As Int16, svrTabId As Long) Handles _evAnlCrt.evalPerYearSearch
        RaiseEvent EvalPerYearSearch(eval, year, svrTabId)
    End Sub

#Region "Top-achive"

    ''' <summary>
    ''' These three builders are not created in the constructor. Each is built on its first Start or
    ''' Get call and then reused.
    ''' </summary>
    Private WithEvents _topCountriesPerYear As TopCountriesPerYear
    Private WithEvents _topApplicantsPerYear As TopApplicantsPerYear
    Private WithEvents _topEvaluation As TopEvaluation

    ''' <summary>
    ''' Top achieve countries per year analyse
    ''' </summary>
    Public Sub StartCcPerYear(svrTabId As Integer, startYear As Int16, endYear As Int16, anlType As CountryAnalise, isMemberbased As Boolean, dteType As AnalyseDate, memlst As Integer())
        If _topCountriesPerYear Is Nothing Then
            _topCountriesPerYear = New TopCountriesPerYear()
        End If
        ' svrTabId is declared Integer here, while most other methods take it as Long; it is
        ' passed last to the builder.
        _topCountriesPerYear.Start(startYear, endYear, anlType, isMemberbased, dteType, memlst, svrTabId)
    End Sub

    ''' <summary>
    ''' Top achieve applicants per year
    ''' </summary>
    Public Sub StartTopApplicantsPerYear(svrTabId As Long, startYear As Int16, endYear As Int16, anlType As ApplicantAnalise, isMemberbased As Boolean, dteType As AnalyseDate,
                                         memlst As Integer())
        If _topApplicantsPerYear Is Nothing Then _topApplicantsPerYear = New TopApplicantsPerYear()
        _topApplicantsPerYear.Start(startYear, endYear, anlType, isMemberbased, dteType, memlst, svrTabId)
    End Sub


    ''' <summary>
    ''' startYear and endYear are Long here, although the per-year country and applicant methods
    ''' take them as Int16.
    ''' </summary>
    Public Sub StartTopEv(svrTabId As Long, isYearChart As Boolean, dteType As AnalyseDate, memLst As Integer(), startYear As Long, endYear As Long)
        If _topEvaluation Is Nothing Then
            _topEvaluation = New TopEvaluation()
        End If
        _topEvaluation.Start(isYearChart, dteType, memLst, startYear, endYear, svrTabId)
    End Sub

    ''' <summary>
    ''' Hands the builder an array of family ids and the server tab id through StartUserServer.
    ''' </summary>
    Public Sub StartTopEvUserServer(usr As VelneZa.User.Model, svrTabId As Long, fam As Long())
        If _topEvaluation Is Nothing Then
            _topEvaluation = New TopEvaluation()
        End If
        _topEvaluation.StartUserServer(fam, svrTabId)
    End Sub

    ''' <summary>
    ''' Takes the per-year family data in the FamYear() shape that GetFamYear returns, so the result
    ''' of one call can be passed to the other.
    ''' </summary>
    Public Sub StartTopEvPerYearUserServer(usr As VelneZa.User.Model, svrTabId As Long, famPrio As FamYear())
        If _topEvaluation Is Nothing Then _topEvaluation = New TopEvaluation()
        _topEvaluation.StartUserServerPerYear(famPrio, svrTabId)
    End Sub

    ''' <summary>
    ''' Returns its result at once from the shared TopEvaluation instance rather than through an
    ''' event. memLst defaults to Nothing when the caller leaves it out.
    ''' </summary>
    Public Function GetFamYear(usr As VelneZa.User.Model, svrTabId As Long, startYear As Int16, endYear As Int16, dteType As AnalyseDate, Optional memLst As Integer() = Nothing) As FamYear()
        If _topEvaluation Is Nothing Then _topEvaluation = New TopEvaluation()
        Return _topEvaluation.GetFamYear(startYear, endYear, dteType, memLst, svrTabId)
    End Function

    ''' <summary>
    ''' Works like GetFamYear but returns plain family ids with no year range or date type. That
    ''' Long() result matches what StartTopEvUserServer takes.
    ''' </summary>
    Public Function GetFam(usr As VelneZa.User.Model, svrTabId As Long, Optional memLst As Integer() = Nothing) As Long()
        If _topEvaluation Is Nothing Then _topEvaluation = New TopEvaluation()
        Return _topEvaluation.GetFam(memLst, svrTabId)
    End Function
#Region "Event Routing"

    ''' <summary>
    ''' Country-per-year clicks from the top-achive builder reach subscribers through the same
    ''' CcPerYear event as those from _ccCrt.
    ''' </summary>
    Private Sub Event_CcPerYear(ccId As Integer, year As Int16, svrTabId As Long) Handles _topCountriesPerYear.ccPerYear
        RaiseEvent CcPerYear(ccId, year, svrTabId)
    End Sub

    Private Sub AppPerYrSrch(atId As Long, year As Int16, svrTabId As Long) Handles _topApplicantsPerYear.appPerYear
        RaiseEvent AppPerYearSrch(atId, year, svrTabId)
    End Sub

    Private Sub Event_EvalSrch(eval As String, svrtabId As Long) Handles _topEvaluation.evalSearch
        RaiseEvent EvalSearch(eval, svrtabId)
    End Sub

    Private Sub Event_EvalPerYearSrch(eval As String, year As Int16, svrTabId As Long) Handles _topEvaluation.evalPerYearSearch
        RaiseEvent EvalPerYearSearch(eval, year, svrTabId)
    End Sub

#End Region

    ''' <summary>
    ''' Disposes only the countries-per-year and applicants-per-year builders. The Nothing checks
    ''' skip builders whose Start was never called.
    ''' </summary>
    Public Sub Dispose()
        If _topCountriesPerYear IsNot Nothing Then
            _topCountriesPerYear.dispose()
        End If
        If _topApplicantsPerYear IsNot Nothing Then
            _topApplicantsPerYear.Dispose()
        End If
    End Sub


#End Region
#Region "top-IPC / CPC"

    Private WithEvents _ipcCreator As TopIpcCreator
    Private WithEvents _cpcCreator As TopCpcCreator

    ''' <summary>
    ''' Raised for both IPC and CPC lists, so a subscriber gets the same item type and checkbox
    ''' flags from either one.
    ''' </summary>
    Public Event AddIpcToSearch(ipclst As IPCSelect.IPCItem(), eclaChk As Boolean, cpcChk As Boolean, icoChk As Boolean, ipcChk As Boolean, smrtChk As Boolean)

    ''' <summary>
    ''' This overload passes Nothing for the member list, False for the flag that the Refresh
    ''' methods set to True, and 0 as the last argument.
    ''' </summary>
    Public Function CreateIpcLst(svrTabId As Long, range As Long) As FormTopIpc
        If _ipcCreator Is Nothing Then _ipcCreator = New TopIpcCreator(ClassificationCreator.ClassType.Ipc)
        _ipcCreator.CreateTopIpcList(svrTabId, range, Nothing, False, 0)
        ' Returns the form held by the creator. Because the creator is reused, every call works on
        ' the same creator's form.
        Return _ipcCreator.TopIpcFrm
    End Function

    ''' <summary>
    ''' Same as the overload above, but limited to the given member list.
    ''' </summary>
    Public Function CreateIpcLst(svrTabId As Long, range As Long, memlst As Integer()) As FormTopIpc
        If _ipcCreator Is Nothing Then _ipcCreator = New TopIpcCreator(ClassificationCreator.ClassType.Ipc)
        _ipcCreator.CreateTopIpcList(svrTabId, range, memlst, False, 0)
        Return _ipcCreator.TopIpcFrm
    End Function

    ''' <summary>
    ''' Mirrors CreateIpcLst for CPC, using a separate creator built with the Cpc class type.
    ''' </summary>
    Public Function CreateCpcLst(svrTabId As Long, range As Long) As FormTopIpc
        If _cpcCreator Is Nothing Then _cpcCreator = New TopCpcCreator(ClassificationCreator.ClassType.Cpc)
        _cpcCreator.CreateTopCpcList(svrTabId, range, Nothing, False, 0)
        Return _cpcCreator.TopCpcFrm
    End Function

    Public Function CreateCpcLst(svrTabId As Long, range As Long, memLst As Integer()) As FormTopIpc
        If _cpcCreator Is Nothing Then _cpcCreator = New TopCpcCreator(ClassificationCreator.ClassType.Cpc)
        _cpcCreator.CreateTopCpcList(svrTabId, range, memLst, False, 0)
        Return _cpcCreator.TopCpcFrm
    End Function


    ''' <summary>
    ''' Refresh calls the same list method with the flag set to True and a member list of Nothing,
    ''' even if the list was first built with a member list.
    ''' </summary>
    Public Sub RefreshIpcLst(svrTabId As Long, range As Long)
        If _ipcCreator Is Nothing Then _ipcCreator = New TopIpcCreator(ClassificationCreator.ClassType.Ipc)
        _ipcCreator.CreateTopIpcList(svrTabId, range, Nothing, True, 0)
    End Sub

    Public Sub RefreshCpcLst(svrTabId As Long, range As Long)
        If _cpcCreator Is Nothing Then _cpcCreator = New TopCpcCreator(ClassificationCreator.ClassType.Cpc)
        _cpcCreator.CreateTopCpcList(svrTabId, range, Nothing, True, 0)
    End Sub

    ''' <summary>
    ''' False when no IPC creator has been built yet; otherwise it reports the creator's IsVisible
    ''' value.
    ''' </summary>
    Public ReadOnly Property IpcIsVisible() As Boolean
        Get
            If _ipcCreator Is Nothing Then Return False
            If _ipcCreator.IsVisible = False Then
                Return False
            End If
            Return True
        End Get
    End Property

    Public ReadOnly Property CpcIsVisible() As Boolean
        Get
            If _cpcCreator Is Nothing Then Return False
            If _cpcCreator.IsVisible = False Then
                Return False
            End If
            Return True
        End Get
    End Property

#Region "Event Routing"

    Private Sub AddToInavSearch(ipcLst As IPCSelect.IPCItem(), eclaChk As Boolean, cpcChk As Boolean, icoChk As Boolean, ipcChk As Boolean, smrtChk As Boolean) Handles _ipcCreator.AddToSearch
        RaiseEvent AddIpcToSearch(ipcLst, eclaChk, cpcChk, icoChk, ipcChk, smrtChk)
    End Sub

    ''' <summary>
    ''' CPC selections are routed into the same AddIpcToSearch event as IPC ones.
    ''' </summary>
    Private Sub AddToInavSearchCpc(ipcLst As IPCSelect.IPCItem(), eclaChk As Boolean, cpcChk As Boolean, icoChk As Boolean, ipcCk As Boolean, smrtChk As Boolean) Handles _cpcCreator.AddToSearch
        RaiseEvent AddIpcToSearch(ipcLst, eclaChk, cpcChk, icoChk, ipcCk, smrtChk)
    End Sub

#End Region

#End Region
#Region "Top Applicants"

    Private WithEvents _autoApplicantClassificationBuilder As TopAppBuilderAutoClass
    Private WithEvents _userApplicantClassificationBuilder As TopAppBuilderUserClass

    ''' <summary>
    ''' Automatic-classification selections raise AddSipApplClsToSearch, while user-classification
    ''' selections raise AddUsrApplClsToSearch. Both pass an Integer-to-String dictionary.
    ''' </summary>
    Public Event AddSipApplClsToSearch(lst As Dictionary(Of Integer, String))
    Public Event AddUsrApplClsToSearch(lst As Dictionary(Of Integer, String))


    ''' <summary>
    ''' Starts UserclassificationTop
    ''' </summary>
    Public Function StartTopApplicantUserClassification(svrTabId As Long) As FormTopAppUserClass
        If _userApplicantClassificationBuilder Is Nothing Then
            _userApplicantClassificationBuilder = New TopAppBuilderUserClass()
        End If
        ' Starts the builder and then returns its form, so the form is read after Start has run.
        _userApplicantClassificationBuilder.Start(svrTabId)
        Return _userApplicantClassificationBuilder.__FrmTpApp
    End Function

    Public Function StartTopApplicantAutomaticClassification(svrTabId As Long) As FormTopAppAutoClass
        If _autoApplicantClassificationBuilder Is Nothing Then
            _autoApplicantClassificationBuilder = New TopAppBuilderAutoClass()
        End If
        ' The automatic builder always gets 100 as its second argument, here and in
        ' RefreshAutoClass.
        _autoApplicantClassificationBuilder.Start(svrTabId, 100)
        Return _autoApplicantClassificationBuilder.__frmTpApp
    End Function

#Region "Event Routing"
    Private Sub Event_AddSipApplClsToSearch(lst As Dictionary(Of Integer, String)) Handles _autoApplicantClassificationBuilder.AddToSearch
        RaiseEvent AddSipApplClsToSearch(lst)
    End Sub

    Private Sub Event_AddUsrApplClsToSearch(lst As Dictionary(Of Integer, String)) Handles _userApplicantClassificationBuilder.AddToSearch
        RaiseEvent AddUsrApplClsToSearch(lst)
    End Sub
#End Region
    ''' <summary>
    ''' No Nothing check here. This field is assigned only in
    ''' StartTopApplicantAutomaticClassification, so that method must run before this one.
    ''' </summary>
    Public Sub RefreshAutoClass(svrTabId As Long)
        _autoApplicantClassificationBuilder.Start(svrTabId, 100)
    End Sub

    ''' <summary>
    ''' False when the automatic builder does not exist yet or its isVisible is False.
    ''' </summary>
    Public ReadOnly Property IsAutoClassVisible() As Boolean
        Get
            If _autoApplicantClassificationBuilder Is Nothing Then Return False
            If _autoApplicantClassificationBuilder.isVisible = False Then Return False
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Like RefreshAutoClass, this needs StartTopApplicantUserClassification to have run first,
    ''' because only that method assigns the field.
    ''' </summary>
    Public Sub RefreshUserClass(svrTabId As Long)
        _userApplicantClassificationBuilder.Start(svrTabId)
    End Sub

    ''' <summary>
    ''' False when the user-classification builder does not exist yet or is not visible.
    ''' </summary>
    Public ReadOnly Property IsUserClassVisible() As Boolean
        Get
            If _userApplicantClassificationBuilder Is Nothing Then Return False
            If _userApplicantClassificationBuilder.isVisible = False Then Return False
            Return True
        End Get
    End Property

#End Region
#Region "Top-Analysis"

    ''' <summary>
    ''' All five of these analysis fields are built in the constructor. The Nothing checks in the
    ''' methods below only rebuild a field if it is later set to Nothing.
    ''' </summary>
    Private WithEvents _topLegalStatus As LegalStatusAnalyse
    Private WithEvents _topPatentsPerYear As PatentsPerYearAnalyse
    Private WithEvents _topCountries As CountriesAnalyse
    Private WithEvents _topSegments As SegmentAnalyse
    Private WithEvents _topClassification As ClassificationAnalyse

    ''' <summary>
    ''' memLst is optional and reaches the builder as Nothing when the caller leaves it out.
    ''' </summary>
    Public Sub CreateTopLegalStatus(svrTabId As Long, isMemberbased As Boolean, Optional memLst As Integer() = Nothing)

        If _topLegalStatus Is Nothing Then _topLegalStatus = New LegalStatusAnalyse()
        _topLegalStatus.Start(svrTabId, isMemberbased, memLst)
    End Sub


    ''' <summary>
    ''' Forwards the year range as Long, with the member list last.
    ''' </summary>
    Public Sub CreateTopPatentsPerYear(svrTabId As Long, startYear As Long, endYear As Long, isMemberbased As Boolean, dteType As AnalyseDate, Optional memLst As Integer() = Nothing)
        If _topPatentsPerYear Is Nothing Then _topPatentsPerYear = New PatentsPerYearAnalyse()
        _topPatentsPerYear.Start(svrTabId, startYear, endYear, isMemberbased, dteType, memLst)
    End Sub


    Public Sub CreateTopCountries(svrTabId As Long, anlType As CountryAnalise, isMemberbased As Boolean, Optional memLst As Integer() = Nothing)
        If _topCountries Is Nothing Then
            _topCountries = New CountriesAnalyse()
        End If
        _topCountries.Start(svrTabId, anlType, isMemberbased, memLst)
    End Sub


    ''' <summary>
    ''' Only this method starts _topSegments, so the Segment and SegmentPerYear events can follow
    ''' only from these calls. It takes no server tab id.
    ''' </summary>
    Public Sub CreateSegmentAnalyse(segmentId As Long, startYear As Long, endYear As Long, withoutYears As Boolean, dateType As AnalyseDate, asPieDiagramm As Boolean)
        If _topSegments Is Nothing Then _topSegments = New SegmentAnalyse()
        _topSegments.Start(segmentId, startYear, endYear, withoutYears, dateType, asPieDiagramm)
    End Sub

    Public Sub CreateTopIpcPerYear(isMemberbased As Boolean, startYear As Long, endYear As Long, isIpc As Boolean, dteType As AnalyseDate, memLst As Integer(), serverTabId As Long)
        If _topClassification Is Nothing Then _topClassification = New ClassificationAnalyse()
        ' Passes the fixed values 0 and 100 between the caller's arguments. isMemberbased comes
        ' first here, while StartIpc below takes isIpc first.
        _topClassification.StartIpcPerYear(isMemberbased, startYear, endYear, isIpc, 0, dteType, 100, memLst, serverTabId)
    End Sub

    Public Sub CreateTopIpc(isMemberbased As Boolean, isIpc As Boolean, serverTabId As Long, memLst As Integer())
        If _topClassification Is Nothing Then _topClassification = New ClassificationAnalyse()
        ' Uses the same fixed values 100 and 0, with the server tab id before the 0.
        _topClassification.StartIpc(isIpc, isMemberbased, 100, memLst, serverTabId, 0)
    End Sub

#End Region
End Class
