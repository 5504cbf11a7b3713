' Builds and shows charts of analysis results in a ChartForm window, with one public Create method
' per kind of analysis plus Open for a serialized chart. Each Create method follows the same path:
' it picks a localized title affix from the date type, replaces chrtFrm with a new ChartForm, and
' calls CreateArea. It then fills the chart through a matching Insert method, sets the title and
' calls ModifyArea. Finally it passes the largest plotted value to ChangeInterval, shows the form
' and calls its setInterval. CreateArea must run before the Insert methods and ModifyArea, because
' both address ChartAreas(0). Clicks reported by the current form are raised again as this class's
' own events.
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing
Imports LngSelect


Public Class ChartCreator

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below subscribe to it. Each Create method assigns
    ''' a new form, which moves those handlers to the new form, so events from windows opened
    ''' earlier are no longer relayed through this class.
    ''' </summary>
    Private WithEvents chrtFrm As ChartForm
    Private m_Chart As New System.Windows.Forms.DataVisualization.Charting.Chart
    ''' <summary>
    ''' A single Random kept as a field, so successive RandomRGBColor calls draw from one sequence
    ''' instead of creating a new generator each time.
    ''' </summary>
    Private m_Rnd As New Random

#Region "Events"
    ''' <summary>
    ''' Each event is raised with the arguments of the matching ChartForm event by the handlers
    ''' further down, so a listener here receives the ids, years and svrTabId exactly as the form
    ''' reported them.
    ''' </summary>
    Public Event ccPerYear(ByVal ccId As Integer, ByVal year As Short, ByVal svrTabId As Long)
    Public Event segment(ByVal segmId As Integer)
    Public Event segmentPerYear(ByVal segmId As Integer, ByVal year As Short)
    Public Event memPerYear(ByVal year As Short, ByVal svrTabId As Long)
    Public Event appPerYear(ByVal atId As Long, ByVal year As Short, ByVal svrTabId As Long)
    Public Event rsSearch(ByVal rs As String, ByVal svrTabId As Long)
    Public Event evalSearch(ByVal eval As String, ByVal svrTabId As Long)
    Public Event evalPerYearSearch(ByVal eval As String, ByVal year As Short, ByVal svrTabId As Long)
#End Region

    '**************************************************
    'open saved chart form
    Public Sub Open(ByVal pth As String)
        chrtFrm = New ChartForm(0, ChartType.SavedChart)
        ' The area is built and styled before Serializer.Load, so the saved file's content is
        ' applied over these defaults rather than being overwritten by them.
        CreateArea()
        ModifyArea()
        'load saved chart
        chrtFrm.Chart.Serializer.Load(pth)
        ' Shown non-modally with GlobModule.Glob.Own as owner; setInterval is called only after
        ' the form is visible, the same order every Create method uses.
        chrtFrm.Show(GlobModule.Glob.Own)
        chrtFrm.setInterval()
    End Sub

    '**************************************************
    '(all)
    'application per year
    Public Sub CreateAppPerYearChart(ByVal svrTabId As Long, ByVal lst As List(Of VelneZa.Analyse.AnalyseEntry), ByVal isMemberbased As Boolean, ByVal cummulated As Boolean, ByVal dteType As VelneZa.Analyse.AnalyseDate)

        ' Holds the largest value any series reaches; ChangeInterval uses it to pick the Y-axis
        ' step.
        Dim intv As Long = 0
        Dim affix As String = ""
        Dim cnt As Long = 0

        'create title affix
        If dteType = VelneZa.Analyse.AnalyseDate.Filed Then
            ' The affix is appended in brackets to the title. A date type matched by none of these
            ' branches leaves it empty, giving a title that ends in " ()". The same chain is
            ' repeated in the other per-year builders.
            affix = LocalisationDb.GetLng(2419)
        ElseIf dteType = VelneZa.Analyse.AnalyseDate.FirstPublished Then
            affix = LocalisationDb.GetLng(1862)
        ElseIf dteType = VelneZa.Analyse.AnalyseDate.Priority Then
            affix = LocalisationDb.GetLng(2228)
        ElseIf dteType = VelneZa.Analyse.AnalyseDate.Published Then
            affix = LocalisationDb.GetLng(190)
        ElseIf dteType = VelneZa.Analyse.AnalyseDate.Granted Then
            affix = LocalisationDb.GetLng(2420)
        End If

        'sort list by name
        lst.Sort(New ChartCreatorICompare.AppEtyComparer())

        ' The list was sorted in place just above with AppEtyComparer, which also reorders the
        ' caller's list. Series are added in list order, so this order decides series order and
        ' palette colours.
        chrtFrm = New ChartForm(svrTabId, ChartType.AppPerYear)
        ' The form is told whether the series are running totals; InsertAppAnlValues below
        ' receives the same cummulated value, so the two stay consistent.
        chrtFrm.CummulatedChart = cummulated
        CreateArea()
        ' InsertAppAnlValues reads its year labels from lst(0), so an empty list throws at that
        ' point.
        InsertAppAnlValues(lst, cummulated)
        ' Member-based and other charts differ only in the localized title text; the data are
        ' drawn the same way.
        If isMemberbased Then
            CreateTitle(LocalisationDb.GetLng(2785) & " (" & affix & ")")
        Else
            CreateTitle(LocalisationDb.GetLng(2784) & " (" & affix & ")")
        End If
        ModifyArea()
        'find max
        For Each ety As VelneZa.Analyse.AnalyseEntry In lst
            ' A cumulated series ends at the entry's total over all years, while a column chart
            ' peaks at the entry's best single year. For example, year counts 3, 7, 2 give 12 when
            ' cumulated and 7 otherwise. intv keeps the largest such value over all entries.
            If cummulated Then
                cnt = 0
                For Each y As VelneZa.Analyse.AnalyseEntry.YearEntry In ety.Years
                    cnt += y.Count
                Next
                If cnt > intv Then intv = cnt
            Else
                cnt = 0
                For Each y As VelneZa.Analyse.AnalyseEntry.YearEntry In ety.Years
                    If cnt < y.Count Then cnt = y.Count
                Next
                If cnt > intv Then intv = cnt
            End If
        Next
        'change interval
        ChangeInterval(intv)
        chrtFrm.Show(GlobModule.Glob.Own)
        chrtFrm.setInterval()

    End Sub

    '**************************************************
    '(all)
    'member per year
    Public Sub CreateMemPerYearChart(ByVal lst As List(Of VelneZa.Analyse.AnalyseEntry), ByVal isMembased As Boolean, ByVal dteType As VelneZa.Analyse.AnalyseDate, ByVal svrTabId As Long)

        Dim intv As Long = 0
        Dim affix As String = ""

        'create title affix
        If dteType = VelneZa.Analyse.AnalyseDate.Filed Then
            affix = LocalisationDb.GetLng(2419)
        ElseIf dteType = VelneZa.Analyse.AnalyseDate.FirstPublished Then
            affix = LocalisationDb.GetLng(1862)
        ElseIf dteType = VelneZa.Analyse.AnalyseDate.Priority Then
            affix = LocalisationDb.GetLng(2228)
        ElseIf dteType = VelneZa.Analyse.AnalyseDate.Published Then
            affix = LocalisationDb.GetLng(190)
        ElseIf dteType = VelneZa.Analyse.AnalyseDate.Granted Then
            affix = LocalisationDb.GetLng(2420)
        End If

        ' Member-per-year charts are not sorted, so the columns appear in the order of lst.
        chrtFrm = New ChartForm(svrTabId, ChartType.MemPerYear)
        CreateArea()
        ' Adds one column per entry, labelled with the entry name under its column.
        InsertMemPerYearAnlValues(lst)
        If isMembased Then
            CreateTitle(LocalisationDb.GetLng(2793) & " (" & affix & ")")
        Else
            CreateTitle(LocalisationDb.GetLng(2794) & " (" & affix & ")")
        End If
        ModifyArea()
        'find max
        For Each ety As VelneZa.Analyse.AnalyseEntry In lst
            ' Each entry is a single column, so its Count is the column height to compare.
            If ety.Count > intv Then intv = ety.Count
        Next
        'change interval
        ChangeInterval(intv)
        chrtFrm.Show(GlobModule.Glob.Own)
        chrtFrm.setInterval()

    End Sub

    '**************************************************
    '(all)
    'Segment Chart
    Public Sub CreateSegmAnlChart(ByVal lst As List(Of VelneZa.Analyse.AnalyseEntry), ByVal dteType As VelneZa.Analyse.AnalyseDate, ByVal chrtType As GlobalDeclarations.ChartType)

        Dim intv As Integer = 0
        Dim affix As String = ""
        Dim cnt As Integer = 0

        'create title affix
        If dteType = VelneZa.Analyse.AnalyseDate.Filed Then
            affix = LocalisationDb.GetLng(2419)
        ElseIf dteType = VelneZa.Analyse.AnalyseDate.FirstPublished Then
            affix = LocalisationDb.GetLng(1862)
        ElseIf dteType = VelneZa.Analyse.AnalyseDate.Priority Then
            affix = LocalisationDb.GetLng(2228)
        ElseIf dteType = VelneZa.Analyse.AnalyseDate.Published Then
            affix = LocalisationDb.GetLng(190)
        ElseIf dteType = VelneZa.Analyse.AnalyseDate.Granted Then
            affix = LocalisationDb.GetLng(2420)
        End If

        'sort list by name
        lst.Sort(New ChartCreatorICompare.SegmentEntryComparer())

        ' The chart type comes from the caller and the form receives 0 instead of a svrTabId.
        ' CummulatedChart is forced on because InsertSegmAnlValues plots running totals.
        chrtFrm = New ChartForm(0, chrtType)
        chrtFrm.CummulatedChart = True
        CreateArea()
        ' With an empty list InsertSegmAnlValues returns early and adds no series. The max loop
        ' then leaves intv at 0, and ChangeInterval picks a step of 5.
        InsertSegmAnlValues(lst)
        CreateTitle(LocalisationDb.GetLng(2659) & " (" & affix & ")")
        ModifyArea()
        'find max
        For Each ety As VelneZa.Analyse.AnalyseEntry In lst
            ' The sum of an entry's year counts equals the last running-total point of its series,
            ' which is also its highest point as long as the counts are not negative.
            cnt = 0
            For Each y As VelneZa.Analyse.AnalyseEntry.YearEntry In ety.Years
                cnt += y.Count
            Next
            If cnt > intv Then intv = cnt
        Next
        'attributes for showing line in tooltips
        For Each serie As DataVisualization.Charting.Series In chrtFrm.Chart.Series
            ' Runs after the Insert call so the points already exist; every point of every series
            ' receives the LineTension custom property with the value 0.0.
            For Each point As DataPoint In serie.Points
                point("LineTension") = "0.0"
            Next
        Next
        'change interval
        ChangeInterval(intv)
        chrtFrm.Show(GlobModule.Glob.Own)
        chrtFrm.setInterval()

    End Sub

    '**************************************************
    'Show Searchresults (Notebyid, Notebygroup)
    'member per segment
    Public Sub CreateSegmAnlChartSimple(ByVal lst As List(Of VelneZa.Analyse.AnalyseEntry), ByVal chrtTyp As GlobalDeclarations.ChartType)

        ' Before building, lst is stored in GlobModule.Glob.SimpleSegmIdLst as a reference, not a
        ' copy, so any code reading that global sees this very list, including later changes to
        ' it.
        Dim intv As Long = 0

        'set global lst
        GlobModule.Glob.SimpleSegmIdLst = lst

        chrtFrm = New ChartForm(0, chrtTyp)
        CreateArea()
        ' InserSegmAnlValuesSimple builds four stacked series, but the max below uses each entry's
        ' Count rather than the height of the stacked column.
        InserSegmAnlValuesSimple(lst)
        CreateTitle(LocalisationDb.GetLng(2665))
        ModifyArea()
        'find max
        For Each ety As VelneZa.Analyse.AnalyseEntry In lst
            If ety.Count > intv Then intv = ety.Count
        Next
        'change interval
        ChangeInterval(intv)
        chrtFrm.Show(GlobModule.Glob.Own)
        chrtFrm.setInterval()

    End Sub

    '**************************************************
    '(Analysis)
    'legal status
    Public Sub CreateRsPie(ByVal lst As List(Of VelneZa.Analyse.LegalStatusEntry), ByVal isMemberbased As Boolean, ByVal svrTabId As Long)

        Dim intv As Long = 0

        ' The legal-status chart is a single pie series with four slices per entry.
        chrtFrm = New ChartForm(svrTabId, ChartType.RsPie)
        CreateArea()
        InsertRsAnlValuesPie(lst)
        If isMemberbased Then
            CreateTitle(LocalisationDb.GetLng(2787))
        Else
            CreateTitle(LocalisationDb.GetLng(2786))
        End If
        ModifyArea()
        'find max
        For Each ety As VelneZa.Analyse.LegalStatusEntry In lst
            ' The largest of the four status counts over all entries drives the Y step, even
            ' though the values are drawn as pie slices.
            If ety.Dead > intv Then intv = ety.Dead
            If ety.Published > intv Then intv = ety.Published
            If ety.Granted > intv Then intv = ety.Granted
            If ety.Utility > intv Then intv = ety.Utility
        Next
        'change interval
        ChangeInterval(intv)
        chrtFrm.Show(GlobModule.Glob.Own)
        chrtFrm.setInterval()

    End Sub

    '**************************************************
    'Show Searchresults (Notebyid, Notebygroup)
    'patent number
    Public Sub CreateSegmAnlChartSimplePie(ByVal lst As List(Of VelneZa.Analyse.AnalyseEntry), ByVal chrtTyp As GlobalDeclarations.ChartType)

        Dim intv As Long = 0

        'set global lst
        GlobModule.Glob.SimpleSegmIdLst = lst

        ' Handles the global list the same way as CreateSegmAnlChartSimple, but draws one pie
        ' slice per entry instead of stacked columns.
        chrtFrm = New ChartForm(0, chrtTyp)
        CreateArea()
        InsertSegmAnlValuesSimplePie(lst)
        CreateTitle(LocalisationDb.GetLng(2665))
        ModifyArea()
        'find max
        For Each ety As VelneZa.Analyse.AnalyseEntry In lst
            If ety.Count > intv Then intv = ety.Count
        Next
        'change interval
        ChangeInterval(intv)
        chrtFrm.Show(GlobModule.Glob.Own)
        chrtFrm.setInterval()

    End Sub

    '**************************************************
    '(all)
    'Evaluation Pie
    Public Sub CreateEvAnlChartPie(ByVal lst As List(Of VelneZa.Analyse.AnalyseEntry), ByVal svrTabId As Long)

        Dim intv As Long = 0

        chrtFrm = New ChartForm(svrTabId, ChartType.EvalPie)
        CreateArea()
        ' Adds one slice per entry, with small slices collected by the threshold settings in
        ' InsertEvAnlValuesPie.
        InsertEvAnlValuesPie(lst)
        CreateTitle(LocalisationDb.GetLng(2789))
        ModifyArea()

        'find max
        For Each ety As VelneZa.Analyse.AnalyseEntry In lst
            If ety.Count > intv Then intv = ety.Count
        Next
        'change interval
        ChangeInterval(intv)
        chrtFrm.Show(GlobModule.Glob.Own)
        chrtFrm.setInterval()

    End Sub

    '**************************************************
    '(all)
    'Evaluation Years
    Public Sub CreateEvAnlChartYears(ByVal lst As List(Of VelneZa.Analyse.AnalyseEntry), ByVal dteType As VelneZa.Analyse.AnalyseDate, ByVal svrTabId As Long)

        Dim intv As Long = 0
        Dim affix As String = ""

        'create title affix
        If dteType = VelneZa.Analyse.AnalyseDate.Filed Then
            affix = LocalisationDb.GetLng(2419)
        ElseIf dteType = VelneZa.Analyse.AnalyseDate.FirstPublished Then
            affix = LocalisationDb.GetLng(1862)
        ElseIf dteType = VelneZa.Analyse.AnalyseDate.Priority Then
            affix = LocalisationDb.GetLng(2228)
        ElseIf dteType = VelneZa.Analyse.AnalyseDate.Published Then
            affix = LocalisationDb.GetLng(190)
        ElseIf dteType = VelneZa.Analyse.AnalyseDate.Granted Then
            affix = LocalisationDb.GetLng(2420)
        End If

        ' CummulatedChart is on because InsertEvAnlValuesYears plots running totals per entry.
        chrtFrm = New ChartForm(svrTabId, ChartType.EvalPerYear)
        chrtFrm.CummulatedChart = True
        CreateArea()
        ' InsertEvAnlValuesYears pads every entry with zero-count years and re-sorts both the
        ' years and lst itself, so the caller's objects have changed once this call returns.
        InsertEvAnlValuesYears(lst)
        CreateTitle(LocalisationDb.GetLng(2788) & " (" & affix & ")")
        ModifyArea()
        'find max
        For Each ety As VelneZa.Analyse.AnalyseEntry In lst
            ' Runs after that padding and sorting, so it sees the modified entries.
            If ety.GetCountFromYears > intv Then intv = ety.GetCountFromYears
        Next
        'change interval
        ChangeInterval(intv)
        chrtFrm.Show(GlobModule.Glob.Own)
        chrtFrm.setInterval()

    End Sub

    '**************************************************
    '(all)
    'Members of a country per year
    Public Sub CreateCountrysPerYearChart(ByVal lst As List(Of VelneZa.Analyse.CountriesPerYearsYear), ByVal anlType As VelneZa.Analyse.CountryAnalise, ByVal isMemberbased As Boolean, ByVal dteType As VelneZa.Analyse.AnalyseDate, ByVal svrTabId As Long)

        Dim intv As Integer = 0
        Dim affix As String = ""

        'create title affix
        If dteType = VelneZa.Analyse.AnalyseDate.Filed Then
            affix = LocalisationDb.GetLng(2419)
        ElseIf dteType = VelneZa.Analyse.AnalyseDate.FirstPublished Then
            affix = LocalisationDb.GetLng(1862)
        ElseIf dteType = VelneZa.Analyse.AnalyseDate.Priority Then
            affix = LocalisationDb.GetLng(2228)
        ElseIf dteType = VelneZa.Analyse.AnalyseDate.Published Then
            affix = LocalisationDb.GetLng(190)
        ElseIf dteType = VelneZa.Analyse.AnalyseDate.Granted Then
            affix = LocalisationDb.GetLng(2420)
        End If

        chrtFrm = New ChartForm(svrTabId, ChartType.MemPerCcPerYear)
        CreateArea()
        ' Series are created from the used countries of lst(0), so an empty list throws inside
        ' this call.
        InsertCountryPerYearValues(lst)
        ' For member-based charts only the Countrys analysis type sets a title. Any other type
        ' leaves the chart without a title and the window text unchanged.
        If isMemberbased Then
            If anlType = VelneZa.Analyse.CountryAnalise.Countrys Then
                CreateTitle(LocalisationDb.GetLng(2790) & " (" & affix & ")")
            End If
        Else
            If anlType = VelneZa.Analyse.CountryAnalise.Countrys Then
                CreateTitle(LocalisationDb.GetLng(2781) & " (" & affix & ")")
            ElseIf anlType = VelneZa.Analyse.CountryAnalise.NamedCountrys Then
                CreateTitle(LocalisationDb.GetLng(2792) & " (" & affix & ")")
            End If
        End If
        ' After ModifyArea, Series(0) is given the Cylinder drawing style; this needs at least one
        ' country with use set, otherwise the Series(0) lookup throws.
        ModifyArea()
        'make cylinders
        chrtFrm.Chart.Series(0)("DrawingStyle") = "Cylinder"

        'find max
        For Each ety As VelneZa.Analyse.CountriesPerYearsYear In lst
            For Each cc As VelneZa.Analyse.CountriesPerYearsYear.CountriesPerYearCountry In ety.ccLst
                ' Only countries flagged use were plotted, so only they count toward the maximum.
                If cc.use AndAlso cc.cnt > intv Then intv = cc.cnt
            Next
        Next
        'change interval
        ChangeInterval(intv)
        chrtFrm.Show(GlobModule.Glob.Own)
        chrtFrm.setInterval()

    End Sub

    '**************************************************
    'Show Searchresults (Notebyid, Notebygroup)
    'Members of a country
    Public Sub CreateCountrysChart(ByVal lst As List(Of VelneZa.Analyse.AnalyseEntry), ByVal anlType As VelneZa.Analyse.CountryAnalise, ByVal isMemberbased As Boolean, ByVal svrTabId As Long)

        Dim intv As Long = 0

        ' InsertCountryPieValues skips entries whose Count is 0, so those entries get neither a
        ' label nor a slice.
        chrtFrm = New ChartForm(svrTabId, ChartType.CountryPie)
        CreateArea()
        InsertCountryPieValues(lst)
        If isMemberbased Then
            If anlType = VelneZa.Analyse.CountryAnalise.Countrys Then
                CreateTitle(LocalisationDb.GetLng(2791))
            End If
        Else
            If anlType = VelneZa.Analyse.CountryAnalise.Countrys Then
                CreateTitle(LocalisationDb.GetLng(2782))
            ElseIf anlType = VelneZa.Analyse.CountryAnalise.NamedCountrys Then
                CreateTitle(LocalisationDb.GetLng(2795))
            End If
        End If
        ModifyArea()
        'find max
        For Each ety As VelneZa.Analyse.AnalyseEntry In lst
            If ety.Count > intv Then intv = ety.Count
        Next
        'change interval
        ChangeInterval(intv)
        chrtFrm.Show(GlobModule.Glob.Own)
        chrtFrm.setInterval()

    End Sub

    '**************************************************
    'Classiffication per year
    Public Sub CreateIpcClassesPerYearChart(ByVal lst As Dictionary(Of Long, VelneZa.Analyse.ClassPerYearEty), ByVal isMemberbased As Boolean, ByVal isIpc As Boolean, ByVal isCummulated As Boolean, ByVal dteType As VelneZa.Analyse.AnalyseDate, ByVal svrTabId As Long)

        Dim intv As Integer = 0
        Dim affix As String = ""

        'create title affix
        If dteType = VelneZa.Analyse.AnalyseDate.Filed Then
            affix = LocalisationDb.GetLng(2419)
        ElseIf dteType = VelneZa.Analyse.AnalyseDate.FirstPublished Then
            affix = LocalisationDb.GetLng(1862)
        ElseIf dteType = VelneZa.Analyse.AnalyseDate.Priority Then
            affix = LocalisationDb.GetLng(2228)
        ElseIf dteType = VelneZa.Analyse.AnalyseDate.Published Then
            affix = LocalisationDb.GetLng(190)
        ElseIf dteType = VelneZa.Analyse.AnalyseDate.Granted Then
            affix = LocalisationDb.GetLng(2420)
        End If

        chrtFrm = New ChartForm(svrTabId, ChartType.ClassifPerYear)
        chrtFrm.CummulatedChart = isCummulated
        CreateArea()
        ' InsertIpcPerYearValues takes its year labels from the first value in the dictionary, so
        ' an empty dictionary fails inside this call.
        InsertIpcPerYearValues(lst, isCummulated)
        ' The title text depends only on isIpc; member-based and other charts get the same title.
        If isIpc Then
            If isMemberbased Then
                CreateTitle("Ipc-Klassen (" & affix & ")")
            Else
                CreateTitle("Ipc-Klassen (" & affix & ")")
            End If
        Else
            If isMemberbased Then
                CreateTitle("Cpc-Klassen (" & affix & ")")
            Else
                CreateTitle("Cpc-Klassen (" & affix & ")")
            End If
        End If
        ' In column mode, Series(0) is then drawn as cylinders; this needs at least one class with
        ' use set.
        ModifyArea()

        'make cylinders if not cummulated
        If isCummulated = False Then chrtFrm.Chart.Series(0)("DrawingStyle") = "Cylinder"

        'find max
        For Each ety As VelneZa.Analyse.ClassPerYearEty In lst.Values
            ' Cumulated mode scales the axis by GetAllYearsCummulated, including entries whose use
            ' flag is off. Column mode uses the highest single year of the used classes.
            If isCummulated Then
                If ety.GetAllYearsCummulated > intv Then intv = ety.GetAllYearsCummulated
            ElseIf ety.use Then
                For Each year As VelneZa.Analyse.ClassPerYearEty.IpcYearEty In ety.years
                    ' CInt narrows the year count to the Integer type of intv.
                    If year.cnt > intv Then intv = CInt(year.cnt)
                Next
            End If
        Next
        'change interval
        ChangeInterval(intv)
        chrtFrm.Show(GlobModule.Glob.Own)
        chrtFrm.setInterval()

    End Sub

    '**************************************************
    'Show Searchresults (Notebyid, Notebygroup)
    'Classiffication
    Public Sub CreateIpcClassesChart(ByVal lst As List(Of VelneZa.Analyse.ClassEty), ByVal isMemberbased As Boolean, ByVal isIpc As Boolean, ByVal svrTabId As Long)

        Dim intv As Integer = 0

        chrtFrm = New ChartForm(svrTabId, ChartType.Classif)
        chrtFrm.CummulatedChart = False
        CreateArea()
        ' Labels and columns come only from classes with Use set, in list order.
        InsertIpcValues(lst, isIpc)
        If isIpc Then
            If isMemberbased Then
                CreateTitle("IPC")
            Else
                CreateTitle("IPC")
            End If
        Else
            If isMemberbased Then
                CreateTitle("CPC")
            Else
                CreateTitle("CPC")
            End If
        End If
        ' Series(0) always exists here, because InsertIpcValues adds exactly one series whatever
        ' the list holds.
        ModifyArea()

        'make cylinders
        chrtFrm.Chart.Series(0)("DrawingStyle") = "Cylinder"

        'find max
        For Each ety As VelneZa.Analyse.ClassEty In lst
            If ety.Cnt > intv Then intv = ety.Cnt
        Next
        'change interval
        ChangeInterval(intv)
        chrtFrm.Show(GlobModule.Glob.Own)
        chrtFrm.setInterval()

    End Sub

    '**************************************************
    'Create a simple chart without elements
    Public Sub CreateChart()

        ' Works on the form already held in chrtFrm, so Open or a Create method must have run
        ' first. CreateArea then replaces the chart areas with a fresh styled area and leaves the
        ' existing series and titles in place.
        chrtFrm.Chart.BackColor = Color.WhiteSmoke
        CreateArea()
        ModifyArea()

        chrtFrm.Show(GlobModule.Glob.Own)
        chrtFrm.setInterval()

    End Sub

    '**************************************************
    'invokes ccPerYear-Event, what invokes search id frontend
    Private Sub ccPerYearSearch(ByVal ccId As Integer, ByVal year As Short, ByVal svrTabId As Long) Handles chrtFrm.ccPerYear
        ' Passes the form's event on to listeners of this class; each handler below does the same
        ' for its own event with unchanged arguments.
        RaiseEvent ccPerYear(ccId, year, svrTabId)
    End Sub

    '**************************************************
    'invokes segment-Event, what invokes search id frontend
    Private Sub segmSearch(ByVal segmId As Integer) Handles chrtFrm.segment
        RaiseEvent segment(segmId)
    End Sub

    '**************************************************
    'invokes segmentPerYear-Event, what invokes search id frontend
    Private Sub segmPerYearSearch(ByVal segmId As Integer, ByVal year As Short) Handles chrtFrm.segmentPerYear
        RaiseEvent segmentPerYear(segmId, year)
    End Sub

    '**************************************************
    'invokes memPerYear-Event, what invokes search id frontend
    Private Sub memPerYearSearch(ByVal year As Short, ByVal svrTabId As Long) Handles chrtFrm.memPerYear
        RaiseEvent memPerYear(year, svrTabId)
    End Sub

    '**************************************************
    'invokes appPerYear-Event, what invokes search id frontend
    Private Sub appPerYearSearch(ByVal atId As Long, ByVal year As Short, ByVal svrTabId As Long) Handles chrtFrm.appPerYear
        RaiseEvent appPerYear(atId, year, svrTabId)
    End Sub

    '**************************************************
    'invokes rsSearch-Event, what invokes search id frontend
    Private Sub rsSrch(ByVal rs As String, ByVal svrTabId As Long) Handles chrtFrm.rsSearch
        RaiseEvent rsSearch(rs, svrTabId)
    End Sub

    '**************************************************
    'invokes evalSearch-Event, what invokes search id frontend
    Private Sub evalSrch(ByVal eval As String, ByVal svrTabId As Long) Handles chrtFrm.evalSearch
        RaiseEvent evalSearch(eval, svrTabId)
    End Sub

    '**************************************************
    'invokes evalPerYearSearch-Event, what invokes search id frontend
    Private Sub evalPerYearSrch(ByVal eval As String, ByVal year As Short, ByVal svrTabId As Long) Handles chrtFrm.evalPerYearSearch
        RaiseEvent evalPerYearSearch(eval, year, svrTabId)
    End Sub

    '***********************************************************************
    'set area settings
    Private Sub CreateArea()
        ' The new area replaces any existing areas, so later ChartAreas(0) lookups in ModifyArea,
        ' the Insert methods and ChangeInterval refer to this area.
        Dim area As New ChartArea

        'clear area
        chrtFrm.Chart.ChartAreas.Clear()
        'add images for axis label checkboxes
        If chrtFrm.Chart.Images.IndexOf("CheckBoxChecked") < 0 Then
            ' Each checkbox image is added only if its name is not registered yet, so repeated
            ' CreateArea calls on the same chart do not add duplicate named images.
            chrtFrm.Chart.Images.Add(New NamedImage("CheckBoxChecked", My.Resources.check_box_checked))
        End If
        If chrtFrm.Chart.Images.IndexOf("CheckBoxUnchecked") < 0 Then
            chrtFrm.Chart.Images.Add(New NamedImage("CheckBoxUnchecked", My.Resources.check_box_unchecked))
        End If
        'set background color to area
        chrtFrm.Chart.BackColor = Color.WhiteSmoke
        ' A 3D view with a slight tilt and rotation, which the cylinder columns and pies are drawn
        ' in.
        area.Area3DStyle.Enable3D = True
        area.Area3DStyle.LightStyle = LightStyle.Realistic
        area.Area3DStyle.Perspective = 1
        area.Area3DStyle.Inclination = 15
        area.Area3DStyle.Rotation = 12
        area.BackColor = Color.Transparent
        ' Cursors and range selection are enabled on both axes, so the user can select ranges with
        ' the mouse.
        area.CursorX.IsUserEnabled = True
        area.CursorX.IsUserSelectionEnabled = True
        area.CursorY.IsUserEnabled = True
        area.CursorY.IsUserSelectionEnabled = True

        'add area to chart
        chrtFrm.Chart.ChartAreas.Add(area)
    End Sub

    '***********************************************************************
    'modify area settings
    Private Sub ModifyArea()
        ' Needs the area added by CreateArea. Fonts are sized at 13 pixels, and X labels are
        ' turned 45 degrees so long year and name labels overlap less.
        chrtFrm.Chart.ChartAreas(0).AxisX.Interval = 2
        chrtFrm.Chart.ChartAreas(0).AxisX.LabelStyle.Font = New Font("Arial", 13, FontStyle.Regular, GraphicsUnit.Pixel)
        chrtFrm.Chart.ChartAreas(0).AxisY.LabelStyle.Font = New Font("Arial", 13, FontStyle.Regular, GraphicsUnit.Pixel)
        chrtFrm.Chart.ChartAreas(0).AxisX.LabelStyle.Angle = 45
        chrtFrm.Chart.ChartAreas(0).AxisY2.LabelStyle.Font = New Font("Arial", 13, FontStyle.Regular, GraphicsUnit.Pixel)
    End Sub

    '***********************************************************************
    'set title settings
    Private Sub CreateTitle(ByVal titleStr As String)
        ' Existing titles are cleared first, so the chart carries a single title; the same text
        ' also becomes the window caption.
        Dim ttle As New Title

        'clear title
        chrtFrm.Chart.Titles.Clear()

        'change settings
        ttle.BackColor = Color.Transparent
        ttle.BorderColor = Color.Maroon
        ttle.BorderDashStyle = ChartDashStyle.Dash
        ttle.BorderWidth = 1
        ttle.Docking = Docking.Top
        ttle.Font = New Font("Verdana", 16, FontStyle.Bold, GraphicsUnit.Pixel)
        ttle.TextStyle = TextStyle.Shadow
        ttle.ForeColor = Color.Black
        ttle.Text = titleStr

        'add title to chart
        chrtFrm.Chart.Titles.Add(ttle)

        'set windowtext
        chrtFrm.Text = titleStr
    End Sub

    '***********************************************
    'set colors for chart
    Private Sub SetColors(Optional ByVal isDataPoint As Boolean = False)
        ' i indexes the nine-colour palette and wraps to 0 when it reaches 9. For example, with 11
        ' series the tenth and eleventh series get the first and second colours again.
        Dim i As Integer
        Dim lstColors As New List(Of Color)

        'set Array with colors
        i = 0
        ' The palette order fixes which colour the first, second and later series or points
        ' receive.
        lstColors.Add(Color.FromArgb(-16744193))
        lstColors.Add(Color.OrangeRed)
        lstColors.Add(Color.Yellow)
        lstColors.Add(Color.FromArgb(-15150796))
        lstColors.Add(Color.Orange)
        lstColors.Add(Color.FromArgb(-11153932))
        lstColors.Add(Color.FromArgb(-8165964))
        lstColors.Add(Color.GreenYellow)
        lstColors.Add(Color.LimeGreen)

        ' Pie charts colour each point of Series(0); other charts colour whole series. Points of
        ' any further series are left as they are.
        If isDataPoint Then
            For Each dpoint As DataPoint In chrtFrm.Chart.Series(0).Points
                If i = 9 Then i = 0
                dpoint.Color = lstColors(i)
                i += 1
            Next
        Else
            For Each srs As DataVisualization.Charting.Series In chrtFrm.Chart.Series
                If i = 9 Then i = 0
                srs.Color = lstColors(i)
                i += 1
            Next
        End If
    End Sub

    '***********************************************************************
    'rondomaly creaes a RGB-Color
    Private Function RandomRGBColor() As Color

        'produce random colors
        Return Color.FromArgb(225, m_Rnd.Next(0, 255), m_Rnd.Next(0, 255), m_Rnd.Next(0, 255))

    End Function

#Region "Analysen"

    '************************************************************************************************************
    'insert values into the chart of a member per year analysis
    Private Sub InsertMemPerYearAnlValues(ByVal lst As List(Of VelneZa.Analyse.AnalyseEntry))
        ' Entry k (counted from 0) gets a label spanning X k+0.8 to k+1.2. That band surrounds X
        ' k+1, where the entry's column is added below, so each name sits under its column.
        Dim x As Integer = 0
        Dim j As Integer = 0

        For Each name As VelneZa.Analyse.AnalyseEntry In lst
            Dim pointStart As Double = 0.8
            Dim pointEnd As Double = 1.2
            pointStart = pointStart + x
            pointEnd = pointEnd + x
            chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(pointStart, pointEnd, name.Name)
            x = x + 1
        Next

        'creates series
        Dim srs As New DataVisualization.Charting.Series
        ' A single series holds one column per entry.
        srs.Name = "Count"
        srs.AxisLabel = "Count"
        chrtFrm.Chart.Series.Add(srs)

        'set charttypes to series
        For Each series As DataVisualization.Charting.Series In chrtFrm.Chart.Series
            series.ChartType = SeriesChartType.Column
        Next

        'create points
        j = 0
        x = 0
        For Each mem As VelneZa.Analyse.AnalyseEntry In lst
            ' j starts at 1 for the first entry, which matches the first label band of 0.8 to 1.2.
            j = j + 1
            chrtFrm.Chart.Series(0).Points.AddXY(j, mem.Count)
            x = x + 1
        Next

        SetColors(False)

    End Sub

    '************************************************************************************************************
    'insert values into the chart of a segment analysis
    Private Sub InsertSegmAnlValues(ByVal lst As List(Of VelneZa.Analyse.AnalyseEntry))
        Dim x As Integer = 0
        Dim y As Integer = 0
        Dim j As Integer = 0

        ' With an empty list the chart is left with no series and no labels.
        If lst.Count < 1 Then
            'no segments available
            Exit Sub
        End If

        'create labels x
        For Each segmY As VelneZa.Analyse.AnalyseEntry.YearEntry In lst(0).Years
            ' Year labels are read from lst(0).Years only, so every entry is expected to list the
            ' same years in the same order. Points are matched to labels by position, not by year
            ' value.
            Dim pointStart As Double = 0.8
            Dim pointEnd As Double = 1.2
            pointStart = pointStart + x
            pointEnd = pointEnd + x
            chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(pointStart, pointEnd, CStr(segmY.Year))
            x = x + 1
        Next

        'creates series
        For Each ety As VelneZa.Analyse.AnalyseEntry In lst
            Dim serie As New DataVisualization.Charting.Series
            ' Series are named after the entry name. The chart's series collection requires unique
            ' names, so two entries with the same Name make Add throw. The axis label holds the
            ' entry id as text.
            serie.Name = ety.Name
            serie.AxisLabel = ety.Id.ToString
            chrtFrm.Chart.Series.Add(serie)
        Next

        'set charttypes to series
        For Each series As DataVisualization.Charting.Series In chrtFrm.Chart.Series
            ' Spline areas, because the points added below are running totals.
            series.ChartType = SeriesChartType.SplineArea
        Next

        'create points
        x = 0
        For Each ety As VelneZa.Analyse.AnalyseEntry In lst
            j = 0
            ' y is the running total for one entry and is reset for each entry. For example,
            ' counts 2, 0, 5 are plotted as 2, 2, 7 at X 1, 2, 3.
            y = 0
            For Each segmY As VelneZa.Analyse.AnalyseEntry.YearEntry In ety.Years
                j = j + 1
                y = CInt(y + segmY.Count)
                chrtFrm.Chart.Series(x).Points.AddXY(j, y)
            Next
            x = x + 1
        Next

        SetColors(False)

    End Sub

    '************************************************************************************************************
    'insert values into the chart of a legal status analysis
    Private Sub InsertRsAnlValuesPie(ByVal lst As List(Of VelneZa.Analyse.LegalStatusEntry))
        Dim x As Integer = 0
        Dim j As Integer = 0

        For Each name As VelneZa.Analyse.LegalStatusEntry In lst
            Dim pointStart As Double = 0.8
            Dim pointEnd As Double = 1.2
            pointStart = pointStart + x
            pointEnd = pointEnd + x
            ' For one entry the four labels sit at 0.8–1.2, 1.8–2.2, 2.8–3.2 and 3.8–4.2, one band
            ' per status, in the same order the slices are added below.
            chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(pointStart, pointEnd, "Utility")
            pointStart = pointStart + 1
            pointEnd = pointEnd + 1
            chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(pointStart, pointEnd, "Dead")
            pointStart = pointStart + 1
            pointEnd = pointEnd + 1
            chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(pointStart, pointEnd, "Published")
            pointStart = pointStart + 1
            pointEnd = pointEnd + 1
            chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(pointStart, pointEnd, "Granted")
        Next

        'create series
        Dim srs As New DataVisualization.Charting.Series
        srs.Name = "Rs"
        srs.AxisLabel = "Rs"
        chrtFrm.Chart.Series.Add(srs)

        'set charttypes to series
        For Each series As DataVisualization.Charting.Series In chrtFrm.Chart.Series
            series.ChartType = SeriesChartType.Pie
        Next

        'create points
        j = 0
        x = 0
        For Each rs As VelneZa.Analyse.LegalStatusEntry In lst
            ' Each entry adds four slices in the order Utility, Dead, Published, Granted. X values
            ' continue across entries: 1–4 for the first entry and 5–8 for the second.
            Dim pnt As New DataPoint

            j = j + 1
            pnt.XValue = j
            pnt.SetValueY(rs.Utility)
            pnt.AxisLabel = "Utility"
            ' Labels are drawn outside the slices with black connector lines, and no slice is
            ' pulled out.
            pnt("PieLabelStyle") = "Outside"
            pnt("PieLineColor") = "Black"
            pnt("Exploded") = "False"
            pnt.Font = New Font("Verdana", 18, FontStyle.Regular, GraphicsUnit.Pixel)
            chrtFrm.Chart.Series(0).Points.Add(pnt)

            j = j + 1
            pnt = New DataPoint
            pnt.XValue = j
            pnt.SetValueY(rs.Dead)
            pnt.AxisLabel = "Dead"
            pnt("PieLabelStyle") = "Outside"
            pnt("PieLineColor") = "Black"
            pnt("Exploded") = "False"
            pnt.Font = New Font("Verdana", 18, FontStyle.Regular, GraphicsUnit.Pixel)
            chrtFrm.Chart.Series(0).Points.Add(pnt)

            j = j + 1
            pnt = New DataPoint
            pnt.XValue = j
            pnt.SetValueY(rs.Published)
            pnt.AxisLabel = "Published"
            pnt("PieLabelStyle") = "Outside"
            pnt("PieLineColor") = "Black"
            pnt("Exploded") = "False"
            pnt.Font = New Font("Verdana", 18, FontStyle.Regular, GraphicsUnit.Pixel)
            chrtFrm.Chart.Series(0).Points.Add(pnt)

            j = j + 1
            pnt = New DataPoint
            pnt.XValue = j
            pnt.SetValueY(rs.Granted)
            pnt.AxisLabel = "Granted"
            pnt("PieLabelStyle") = "Outside"
            pnt("PieLineColor") = "Black"
            pnt("Exploded") = "False"
            pnt.Font = New Font("Verdana", 18, FontStyle.Regular, GraphicsUnit.Pixel)
            chrtFrm.Chart.Series(0).Points.Add(pnt)

        Next

        ' Colours run through the palette slice by slice, so from the tenth slice on the colours
        ' repeat.
        SetColors(True)

        'customproperty
        For Each srs2 As DataVisualization.Charting.Series In chrtFrm.Chart.Series
            ' Assigning the whole CustomProperties string replaces any custom properties already
            ' on the series. The other pie builders use the indexer instead, which sets one
            ' property at a time.
            srs2.CustomProperties = "3DLabelLineSize=30"
        Next

    End Sub

    '************************************************************************************************************
    'Segment Chart of segment patente
    Private Sub InsertSegmAnlValuesSimplePie(ByVal lst As List(Of VelneZa.Analyse.AnalyseEntry))
        Dim x As Integer = 0
        Dim j As Integer = 0

        ' One label per entry; entry k (from 0) spans k+0.8 to k+1.2.
        For Each ety As VelneZa.Analyse.AnalyseEntry In lst
            Dim pointStart As Double = 0.8
            Dim pointEnd As Double = 1.2
            pointStart = pointStart + x
            pointEnd = pointEnd + x
            chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(pointStart, pointEnd, ety.Name)
            x = x + 1
        Next

        'create series
        Dim srs As New DataVisualization.Charting.Series
        srs.Name = "Segmente"
        srs.AxisLabel = "Segmente"
        chrtFrm.Chart.Series.Add(srs)

        'set charttypes to series
        For Each series As DataVisualization.Charting.Series In chrtFrm.Chart.Series
            series.ChartType = SeriesChartType.Pie
        Next

        'create points
        j = 0
        x = 0
        For Each segm As VelneZa.Analyse.AnalyseEntry In lst

            ' One slice per entry, with its Count as value and its Name as label.
            Dim pnt As New DataPoint
            j = j + 1
            pnt.XValue = j
            pnt.SetValueY(segm.Count)
            pnt.AxisLabel = segm.Name
            pnt("PieLabelStyle") = "Outside"
            pnt("PieLineColor") = "Black"
            pnt("Exploded") = "False"
            pnt.Font = New Font("Verdana", 18, FontStyle.Regular, GraphicsUnit.Pixel)
            chrtFrm.Chart.Series(0).Points.Add(pnt)
            x = x + 1

        Next

        SetColors(True)

        'customproperty
        For Each srs2 As DataVisualization.Charting.Series In chrtFrm.Chart.Series
            srs2("3DLabelLineSize") = "30"
        Next

    End Sub

    '************************************************
    'insert values into chart of Evaluation analysis
    Private Sub InsertEvAnlValuesYears(ByVal lst As List(Of VelneZa.Analyse.AnalyseEntry))
        Dim x As Integer = 0
        Dim isAllreadyInList As Boolean
        Dim y As Integer = 0
        Dim cntv As Integer = 0
        Dim pointStart As Double = 0.8
        Dim pointEnd As Double = 1.2
        Dim j As Integer = 0
        Dim yLst As New List(Of Long)

        'create list of existing years
        isAllreadyInList = False
        ' Distinct years across all entries are collected by a linear search through yLst and then
        ' sorted in ascending order.
        For Each ety As VelneZa.Analyse.AnalyseEntry In lst
            For Each year As VelneZa.Analyse.AnalyseEntry.YearEntry In ety.Years
                Dim yrAsNbr As Long = year.Year
                isAllreadyInList = False
                For Each yr As Long In yLst
                    If yr = yrAsNbr Then
                        isAllreadyInList = True
                    End If
                Next
                If isAllreadyInList = False Then
                    yLst.Add(yrAsNbr)
                End If
            Next
        Next
        'sort year list
        yLst.Sort()

        'add missing years to analysis entry
        isAllreadyInList = False
        ' x is 0 only for the first year and 1 afterwards, so the labels step by one: 0.8–1.2,
        ' 1.8–2.2, 2.8–3.2, matching points at X 1, 2, 3.
        For Each yr As Long In yLst
            pointStart = pointStart + x
            pointEnd = pointEnd + x
            chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(pointStart, pointEnd, yr.ToString)
            x = 1
            isAllreadyInList = False
            For Each ety As VelneZa.Analyse.AnalyseEntry In lst
                isAllreadyInList = False
                'check if year is allready in enty list
                For Each ye As VelneZa.Analyse.AnalyseEntry.YearEntry In ety.Years
                    If yr = ye.Year Then
                        isAllreadyInList = True
                    End If
                Next
                ' An entry missing a year gets a zero-count YearEntry appended, which changes the
                ' caller's entries. For example, if A has 2001 and 2003 and B has 2002, A gains
                ' 2002 and B gains 2001 and 2003, all with count 0, so both end up with three
                ' years.
                If isAllreadyInList = False Then
                    Dim nwYear As New VelneZa.Analyse.AnalyseEntry.YearEntry
                    nwYear.Count = 0
                    nwYear.Year = yr
                    ety.Years.Add(nwYear)
                End If
            Next
        Next

        'sort years of each entry
        For Each ety As VelneZa.Analyse.AnalyseEntry In lst
            ' Appended years sit at the end of each list until this sort runs; the points below
            ' are taken in list order, so the sort must come first.
            ety.Years.Sort(New ChartCreatorICompare.EvEtyYearComparer())
        Next

        'sort by name
        lst.Sort(New ChartCreatorICompare.EvEntryComparer())

        'creates series
        For Each srs As VelneZa.Analyse.AnalyseEntry In lst
            ' Series follow the list order set by EvEntryComparer just above, and the entry names
            ' must be unique within the chart.
            Dim serie As New DataVisualization.Charting.Series
            serie.Name = srs.Name
            serie.AxisLabel = srs.Name
            chrtFrm.Chart.Series.Add(serie)
        Next

        'set charttypes to series
        For Each series As DataVisualization.Charting.Series In chrtFrm.Chart.Series
            series.ChartType = SeriesChartType.SplineArea
        Next

        'create points
        x = 0
        For Each ety As VelneZa.Analyse.AnalyseEntry In lst
            j = 0
            ' Running total per entry. For example, counts 4, 0, 2 are plotted as 4, 4, 6 at X 1,
            ' 2, 3.
            cntv = 0
            For Each segmY As VelneZa.Analyse.AnalyseEntry.YearEntry In ety.Years
                cntv = CInt(cntv + segmY.Count)
                j = j + 1
                chrtFrm.Chart.Series(x).Points.AddXY(j, cntv)

            Next
            x = x + 1
        Next

        SetColors(False)

    End Sub

    '************************************************
    'insert values into chart of Evaluation analysis
    Private Sub InsertEvAnlValuesPie(ByVal lst As List(Of VelneZa.Analyse.AnalyseEntry))

        Dim x As Integer = 0
        Dim j As Integer = 0
        Dim pointStart As Double = 0.8
        Dim pointEnd As Double = 1.2
        Dim cnt As Integer = 0

        For Each ety As VelneZa.Analyse.AnalyseEntry In lst
            pointStart = pointStart + x
            pointEnd = pointEnd + x
            chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(pointStart, pointEnd, ety.Name)
            cnt = CInt(cnt + ety.Count)
            x = x + 1
        Next

        'creates series
        Dim serie As New DataVisualization.Charting.Series
        serie.Name = "Evaluation"
        serie.AxisLabel = "Evaluation"
        chrtFrm.Chart.Series.Add(serie)

        'set charttypes to series
        For Each srs As DataVisualization.Charting.Series In chrtFrm.Chart.Series
            srs.ChartType = SeriesChartType.Pie
        Next

        'create points
        j = 0
        x = 0
        For Each ety As VelneZa.Analyse.AnalyseEntry In lst
            ' One slice per entry, at X values 1 to n in list order.
            Dim pnt As New DataPoint
            j = j + 1
            pnt.XValue = j
            pnt.SetValueY(ety.Count)
            pnt.AxisLabel = ety.Name
            pnt("PieLabelStyle") = "Outside"
            pnt("PieLineColor") = "Black"
            pnt("Exploded") = "False"
            pnt.Font = New Font("Verdana", 18, FontStyle.Regular, GraphicsUnit.Pixel)
            chrtFrm.Chart.Series(0).Points.Add(pnt)
            x = x + 1
        Next

        SetColors(True)

        'customproperty
        For Each srs As DataVisualization.Charting.Series In chrtFrm.Chart.Series
            srs("3DLabelLineSize") = "30"
            ' With CollectedThresholdUsePercent True, CollectedThreshold 90 is a percentage of the
            ' pie total, and slices below it are merged into one collected slice. For example,
            ' with counts 95 and 5, the 5 slice is under 90 percent and is collected, while the 95
            ' slice is not. MinimumRelativePieSize keeps the pie from shrinking below 10 percent
            ' of the area to make room for the outside labels.
            srs("CollectedThresholdUsePercent") = "True"
            srs("CollectedThreshold") = "90"
            srs("PieDrawingStyle") = "SoftEdge"
            srs("MinimumRelativePieSize") = "10"
        Next

    End Sub

    '************************************************************************************************************
    'insert values into the chart of a countries analysis
    Private Sub InsertCountryPieValues(ByVal lst As List(Of VelneZa.Analyse.AnalyseEntry))

        Dim x As Integer = 0
        Dim j As Integer = 0
        Dim pointStart As Double = 0.8
        Dim pointEnd As Double = 1.2
        Dim cnt As Integer = 0

        'create labels
        For Each ety As VelneZa.Analyse.AnalyseEntry In lst
            ' Entries with Count 0 get no label. The same Count > 0 filter is used in the point
            ' loop, so the number of labels matches the number of slices.
            If ety.Count > 0 Then
                pointStart = pointStart + x
                pointEnd = pointEnd + x
                chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(pointStart, pointEnd, ety.Name)
                cnt = CInt(cnt + ety.Count)
                x = x + 1
            End If
        Next

        'creates series
        Dim srs As New DataVisualization.Charting.Series
        srs.Name = "Countries"
        srs.AxisLabel = "Countries"
        chrtFrm.Chart.Series.Add(srs)

        'set charttypes to series
        For Each series As DataVisualization.Charting.Series In chrtFrm.Chart.Series
            series.ChartType = SeriesChartType.Pie
        Next

        'create points
        j = 0
        x = 0
        For Each cc As VelneZa.Analyse.AnalyseEntry In lst
            If cc.Count > 0 Then
                Dim pnt As New DataPoint
                j = j + 1
                pnt.XValue = j
                pnt.SetValueY(cc.Count)
                pnt.AxisLabel = cc.Name
                pnt("PieLabelStyle") = "Outside"
                pnt("PieLineColor") = "Black"
                pnt("Exploded") = "False"
                pnt.Font = New Font("Verdana", 18, FontStyle.Regular, GraphicsUnit.Pixel)
                chrtFrm.Chart.Series(0).Points.Add(pnt)
                x = x + 1
            End If
        Next

        SetColors(True)

        'customproperty
        For Each srs2 As DataVisualization.Charting.Series In chrtFrm.Chart.Series
            ' Same pie settings as the evaluation pie, including the collecting of slices under
            ' the 90 percent threshold.
            srs2("3DLabelLineSize") = "30"
            srs2("CollectedThresholdUsePercent") = "True"
            srs2("CollectedThreshold") = "90"
            srs2("PieDrawingStyle") = "SoftEdge"
            srs2("MinimumRelativePieSize") = "10"
        Next

    End Sub

    '************************************************************************************************************
    'Segment Chart of sngle patent
    Private Sub InserSegmAnlValuesSimple(ByVal lst As List(Of VelneZa.Analyse.AnalyseEntry))
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim x As Integer = 0

        For Each ety As VelneZa.Analyse.AnalyseEntry In lst
            Dim pointStart As Double = 0.8
            Dim pointEnd As Double = 1.2
            pointStart = pointStart + x
            pointEnd = pointEnd + x
            chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(pointStart, pointEnd, ety.Name)
            x = x + 1
        Next

        'create series
        Dim srs As New DataVisualization.Charting.Series
        ' Four stacked series in the fixed order Utility, Dead, Published, Granted. StackedColumn
        ' piles them into one column per entry.
        srs.Name = "Utility"
        srs.AxisLabel = "Utility"
        srs.ChartType = SeriesChartType.StackedColumn
        chrtFrm.Chart.Series.Add(srs)
        srs = New DataVisualization.Charting.Series
        srs.Name = "Dead"
        srs.AxisLabel = "Dead"
        srs.ChartType = SeriesChartType.StackedColumn
        chrtFrm.Chart.Series.Add(srs)
        srs = New DataVisualization.Charting.Series
        srs.Name = "Published"
        srs.AxisLabel = "Published"
        srs.ChartType = SeriesChartType.StackedColumn
        chrtFrm.Chart.Series.Add(srs)
        srs = New DataVisualization.Charting.Series
        srs.Name = "Granted"
        srs.AxisLabel = "Granted"
        srs.ChartType = SeriesChartType.StackedColumn
        chrtFrm.Chart.Series.Add(srs)

        'create points
        j = 0
        x = 0
        ' The For Each casts each element to AnalyseLegalStatusEntry, so lst must hold that type.
        ' Element j adds its four counts at X j, one in each series; for example, counts 1, 2, 3,
        ' 4 stack into a column of height 10.
        For Each rs As VelneZa.Analyse.AnalyseLegalStatusEntry In lst
            j = j + 1
            chrtFrm.Chart.Series(0).Points.AddXY(j, rs.UtilityModelCount)
            chrtFrm.Chart.Series(1).Points.AddXY(j, rs.DeadCount)
            chrtFrm.Chart.Series(2).Points.AddXY(j, rs.PublishedCount)
            chrtFrm.Chart.Series(3).Points.AddXY(j, rs.GrantedCount)
            x = x + 1
        Next

        SetColors(False)

    End Sub

    '************************************************
    'insert values into chart of application analysis
    Private Sub InsertAppAnlValues(ByVal lst As List(Of VelneZa.Analyse.AnalyseEntry), ByVal cummulated As Boolean)

        ' Year labels are taken from lst(0), so all entries are expected to have the same years in
        ' the same order, and an empty list throws at lst(0).
        Dim x As Integer = 0
        Dim j As Integer = 0
        Dim cnt As Long = 0

        'create labels
        For Each year As VelneZa.Analyse.AnalyseEntry.YearEntry In lst(0).Years
            Dim pointStart As Double = 0.8
            Dim pointEnd As Double = 1.2
            pointStart = pointStart + x
            pointEnd = pointEnd + x
            chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(pointStart, pointEnd, CStr(year.Year))
            x = x + 1
        Next

        'creates series
        x = 0
        For Each ety As VelneZa.Analyse.AnalyseEntry In lst
            Dim serie As New DataVisualization.Charting.Series
            serie.Name = ety.Name
            ' The axis label carries the entry id as text.
            serie.AxisLabel = ety.Id.ToString
            chrtFrm.Chart.Series.Add(serie)
        Next

        'set charttypes to series
        If cummulated Then
            ' Cumulated charts are drawn as spline areas, otherwise as cylinder columns.
            For Each series As DataVisualization.Charting.Series In chrtFrm.Chart.Series
                series.ChartType = SeriesChartType.SplineArea
            Next
        Else
            For Each series As DataVisualization.Charting.Series In chrtFrm.Chart.Series
                series.ChartType = SeriesChartType.Column
                series("DrawingStyle") = "Cylinder"
            Next
        End If

        'create points
        x = 0
        If cummulated Then
            For Each ety As VelneZa.Analyse.AnalyseEntry In lst
                ' j starts at 1 so the first year lands in the first label band of 0.8 to 1.2.
                ' Running-total example: counts 3, 7, 2 give points 3, 10, 12.
                j = 1
                cnt = 0
                For Each year As VelneZa.Analyse.AnalyseEntry.YearEntry In ety.Years
                    cnt = cnt + CLng(year.Count)
                    chrtFrm.Chart.Series(x).Points.AddXY(j, cnt)
                    j = j + 1
                Next
                x = x + 1
            Next
        Else
            For Each ety As VelneZa.Analyse.AnalyseEntry In lst
                ' In column mode each year's own count is plotted.
                j = 1
                For Each year As VelneZa.Analyse.AnalyseEntry.YearEntry In ety.Years
                    chrtFrm.Chart.Series(x).Points.AddXY(j, year.Count)
                    j = j + 1
                Next
                x = x + 1
            Next
        End If

        SetColors(False)

    End Sub

    '************************************************************************************************************
    'insert values into the chart of a countries analysis
    Private Sub InsertCountryPerYearValues(ByVal lst As List(Of VelneZa.Analyse.CountriesPerYearsYear))

        Dim x As Integer = 0
        Dim j As Integer = 0

        'create labels
        For Each year As VelneZa.Analyse.CountriesPerYearsYear In lst
            Dim pointStart As Double = 0.8
            Dim pointEnd As Double = 1.2
            pointStart = pointStart + x
            pointEnd = pointEnd + x
            chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(pointStart, pointEnd, CStr(year.year))
            x = x + 1
        Next

        'creates series
        x = 0
        ' Series are created from the used countries in lst(0).ccLst, in that order; an empty lst
        ' throws here.
        For Each cc As VelneZa.Analyse.CountriesPerYearsYear.CountriesPerYearCountry In lst(0).ccLst
            If cc.use Then
                Dim serie As New DataVisualization.Charting.Series
                serie.Name = cc.ccNme
                serie.AxisLabel = cc.ccId.ToString
                chrtFrm.Chart.Series.Add(serie)
            End If
        Next

        'set charttypes to series
        For Each series As DataVisualization.Charting.Series In chrtFrm.Chart.Series
            series.ChartType = SeriesChartType.Column
            series("DrawingStyle") = "Cylinder"
        Next

        'create points
        j = 0
        x = 0
        ' Points are matched to series by position among the used countries, so each year's ccLst
        ' must list the same used countries in the same order as the first year. For example, if
        ' the first year has A used, B unused and C used, series 0 is A and series 1 is C, and in
        ' every year A's count goes to series 0 and C's to series 1. A year with more used
        ' countries than there are series indexes past the collection and throws.
        For Each year As VelneZa.Analyse.CountriesPerYearsYear In lst
            j = j + 1
            x = 0
            For Each cc As VelneZa.Analyse.CountriesPerYearsYear.CountriesPerYearCountry In year.ccLst
                If cc.use Then
                    chrtFrm.Chart.Series(x).Points.AddXY(j, cc.cnt)
                    x = x + 1
                End If
            Next
        Next

        SetColors(False)

    End Sub

    '************************************************************************************************************
    'insert values into the chart of ipc class per year analysis
    Private Sub InsertIpcPerYearValues(ByVal lst As Dictionary(Of Long, VelneZa.Analyse.ClassPerYearEty), ByVal isCummulated As Boolean)

        ' Year labels come from the first value in the dictionary. ElementAtOrDefault returns
        ' Nothing for an empty dictionary, and reading years from it then throws.
        Dim x As Integer = 0
        Dim iId As Dictionary(Of Integer, IPCSelect.IPCItem)
        Dim iLst As List(Of Integer)
        Dim j As Integer = 0

        'create labels x
        For Each year As VelneZa.Analyse.ClassPerYearEty.IpcYearEty In lst.Values.ElementAtOrDefault(0).years
            Dim pointStart As Double = 0.8
            Dim pointEnd As Double = 1.2
            pointStart = pointStart + x
            pointEnd = pointEnd + x
            chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(pointStart, pointEnd, CStr(year.year))
            x = x + 1
        Next

        'get names of ids
        iLst = New List(Of Integer)
        ' Ids of the used classes are collected and resolved to items in a single GetItemsById
        ' call.
        For Each y As VelneZa.Analyse.ClassPerYearEty In lst.Values
            If y.use Then
                iLst.Add(y.id)
            End If
        Next
        iId = IPCSelect.IPCList.GetItemsById(iLst.ToArray)

        'creates series
        For Each ety As VelneZa.Analyse.ClassPerYearEty In lst.Values
            If ety.use Then
                Dim serie As New DataVisualization.Charting.Series
                Dim obj As IPCSelect.IPCItem = Nothing
                ' A class whose id is not in the result still gets a series, only without the
                ' short name and text. This keeps the series indexes aligned with the point loop
                ' below.
                If iId.TryGetValue(ety.id, obj) = True Then
                    serie.Name = obj.GetShortName
                    serie.AxisLabel = obj.Text
                End If
                chrtFrm.Chart.Series.Add(serie)
            End If
        Next

        'set charttypes to series
        For Each series As DataVisualization.Charting.Series In chrtFrm.Chart.Series
            If isCummulated = False Then
                series.ChartType = SeriesChartType.Column
                series("DrawingStyle") = "Cylinder"
            Else
                series.ChartType = SeriesChartType.SplineArea
            End If
        Next

        'create points
        x = 0
        ' The series index x advances only for used classes. Series creation and both point loops
        ' walk lst.Values with the same use filter, so each class's points land in its own series.
        If isCummulated = True Then
            For Each ety As VelneZa.Analyse.ClassPerYearEty In lst.Values
                If ety.use Then
                    Dim cnt As Long = 0
                    j = 1
                    For Each year As VelneZa.Analyse.ClassPerYearEty.IpcYearEty In ety.years
                        ' Running total per class. For example, counts 1, 4, 0 give points 1, 5, 5
                        ' at X 1, 2, 3.
                        cnt = cnt + year.cnt
                        'chart series(xValue, yValue)
                        chrtFrm.Chart.Series(x).Points.AddXY(j, cnt)
                        j = j + 1
                    Next
                    x = x + 1
                End If
            Next
        Else
            For Each ety As VelneZa.Analyse.ClassPerYearEty In lst.Values
                If ety.use Then
                    j = 1
                    For Each year As VelneZa.Analyse.ClassPerYearEty.IpcYearEty In ety.years
                        'chart series(xValue, yValue)
                        chrtFrm.Chart.Series(x).Points.AddXY(j, year.cnt)
                        j = j + 1
                    Next
                    x = x + 1
                End If
            Next
        End If

        SetColors(False)

    End Sub

    '************************************************************************************************************
    'insert values into the chart of an ipc class analysis
    Private Sub InsertIpcValues(ByVal lst As List(Of VelneZa.Analyse.ClassEty), ByVal isIpc As Boolean)

        Dim x As Integer = 0
        Dim iId As Dictionary(Of Integer, IPCSelect.IPCItem)
        Dim iLst As List(Of Integer)
        Dim itm As IPCSelect.IPCItem = Nothing

        'get names of ids
        iLst = New List(Of Integer)
        ' Only classes with Use set are resolved, labelled and plotted. The three loops use the
        ' same filter and order, so label k (from 0) sits under the point at X k+1.
        For Each cls As VelneZa.Analyse.ClassEty In lst
            If cls.Use Then
                iLst.Add(cls.IpcId)
            End If
        Next
        iId = New Dictionary(Of Integer, IPCSelect.IPCItem)
        iId = IPCSelect.IPCList.GetItemsById(iLst.ToArray)

        'create labels x
        For Each cls As VelneZa.Analyse.ClassEty In lst
            If cls.Use Then
                Dim pointStart As Double = 0.8
                Dim pointEnd As Double = 1.2
                Dim shrt As String
                pointStart = pointStart + x
                pointEnd = pointEnd + x

                ' An id that cannot be resolved gets an empty label but still gets its column.
                If iId.TryGetValue(cls.IpcId, itm) Then
                    shrt = itm.GetShortName
                Else
                    shrt = ""
                End If

                chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(pointStart, pointEnd, shrt)
                x = x + 1
            End If
        Next

        'creates series
        If isIpc Then
            ' A single series, named after the classification shown.
            Dim serie As New DataVisualization.Charting.Series
            serie.Name = "IPC"
            chrtFrm.Chart.Series.Add(serie)
        Else
            Dim serie As New DataVisualization.Charting.Series
            serie.Name = "CPC"
            chrtFrm.Chart.Series.Add(serie)
        End If

        'set charttypes to series
        For Each series As DataVisualization.Charting.Series In chrtFrm.Chart.Series
            series.ChartType = SeriesChartType.Column
            series("DrawingStyle") = "Cylinder"
        Next

        'create points
        x = 1
        ' x restarts at 1 for the X values of the points, matching the label bands 0.8–1.2,
        ' 1.8–2.2 and so on.
        For Each cls As VelneZa.Analyse.ClassEty In lst
            If cls.Use Then
                chrtFrm.Chart.Series(0).Points.AddXY(x, cls.Cnt)
                x = x + 1
            End If
        Next

        SetColors(False)

    End Sub

#End Region

    '***********************************************************************
    'Change Yaxis Interval by the maximum value of the chart dynamically
    Private Sub ChangeInterval(ByVal maxVal As Long)
        ' The step is one twentieth of the first power of ten above maxVal. For example, a maximum
        ' of 420 falls below 1000 and gives steps of 50, about nine grid lines. A maximum of 0
        ' gets a step of 5, and values of 10,000,000 or more match no branch and leave the axis
        ' interval unchanged.
        If maxVal < 100 Then
            chrtFrm.Chart.ChartAreas(0).AxisY.Interval = 5
        ElseIf maxVal < 1000 Then
            chrtFrm.Chart.ChartAreas(0).AxisY.Interval = 50
        ElseIf maxVal < 10000 Then
            chrtFrm.Chart.ChartAreas(0).AxisY.Interval = 500
        ElseIf maxVal < 100000 Then
            chrtFrm.Chart.ChartAreas(0).AxisY.Interval = 5000
        ElseIf maxVal < 1000000 Then
            chrtFrm.Chart.ChartAreas(0).AxisY.Interval = 50000
        ElseIf maxVal < 10000000 Then
            chrtFrm.Chart.ChartAreas(0).AxisY.Interval = 500000
        End If
    End Sub

End Class
