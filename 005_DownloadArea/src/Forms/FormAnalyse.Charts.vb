' Builds the analysis window: each chart picture on the family and member tabs starts one chart
' over the current server-side search result. Each chart uses the year range, combo choices and
' date type set beside its picture, plus the scope chosen by the option buttons. Every handler
' first makes sure an analysis object exists, stored in _sipAnalyse and, if that is still empty,
' in Glob1.Analyse. It then checks for a result or a selected segment, collects member ids through
' GetMemLst and calls the chart method under a wait cursor. Later handlers run this same sequence
' through RunChart with a lambda, and closing the window disposes the shared object and clears
' both global references.
Imports DownloadArea.Forms
Imports System.Windows.Forms
Imports System.Drawing
Imports MeGlob

Namespace Forms
Partial Public Class FormAnalyse
    Inherits System.Windows.Forms.Form

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.Text = LngSelect.My.Resources.strings.analysis
    End Sub

    ''' <summary>
    ''' Analysis object of this form, created by the first chart or open click rather than in the
    ''' constructor; WithEvents lets methods of this class attach to its events with Handles.
    ''' </summary>
    Private WithEvents _sipAnalyse As ChartCreator.ChartCreator_Itf
    ''' <summary>
    ''' One ToolTip serves every chart picture; its texts are only set by Translate, so tooltips
    ''' stay empty until Translate has run.
    ''' </summary>
    Private ReadOnly _tooltip As ToolTip = New ToolTip

    ''' <summary>
    ''' Wird aufgerufen, wenn das Analysefenster geschlossen wird. Die Verwendeten Variablen werden freigegeben.
    ''' </summary>
    Private Sub FormAnalyse_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Clearing FrmAnalyse tells other code that no analysis window is open; Dispose runs
        ' before Glob1.Analyse is set to Nothing, so a window opened later finds the slot empty
        ' and stores a fresh object.
        Try

            Glob1.FrmAnalyse = Nothing
            If Not Glob1.Analyse Is Nothing Then
                Glob1.Analyse.Dispose()
                Glob1.Analyse = Nothing
            End If

        Catch ex As Exception
            ' The error is only shown; closing goes on, because e.Cancel is never set.
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Übersetzt das Formular in die entsprechende Sprache
    ''' </summary>
    Public Sub Translate()
        ' Family
        Me.fam_lblCntrYear.Text = LngSelect.LocalisationDb.GetLng(2781)
        ' A chart label and the tooltip of its picture read the same text id, so both follow a
        ' language change together.
        Me._tooltip.SetToolTip(Me.fam_imgCntrYear, LngSelect.LocalisationDb.GetLng(2781))
        Me.fam_lblCtrPie.Text = LngSelect.LocalisationDb.GetLng(2782)
        Me._tooltip.SetToolTip(Me.fam_imgCntrCake, LngSelect.LocalisationDb.GetLng(2782))
        Me.fam_lblFamSegPie.Text = LngSelect.LocalisationDb.GetLng(2665)
        Me._tooltip.SetToolTip(Me.fam_imgFamSegPie, LngSelect.LocalisationDb.GetLng(2665))
        Me.fam_lblRs.Text = LngSelect.LocalisationDb.GetLng(2786)
        Me._tooltip.SetToolTip(Me.fam_imgTopRs, LngSelect.LocalisationDb.GetLng(2786))
        Me.fam_lblPatYear.Text = LngSelect.LocalisationDb.GetLng(2783)
        Me._tooltip.SetToolTip(Me.fam_imgPatYear, LngSelect.LocalisationDb.GetLng(2783))
        Me.fam_lblFamSegYear.Text = LngSelect.LocalisationDb.GetLng(2659)
        Me._tooltip.SetToolTip(Me.fam_imgFamSegYear, LngSelect.LocalisationDb.GetLng(2659))
        Me.fam_lblTopEv.Text = LngSelect.LocalisationDb.GetLng(2789)
        Me._tooltip.SetToolTip(Me.fam_imgTopEv, LngSelect.LocalisationDb.GetLng(2789))
        Me.fam_lblFamSeg.Text = LngSelect.LocalisationDb.GetLng(2658)
        Me._tooltip.SetToolTip(Me.fam_imgFamSeg, LngSelect.LocalisationDb.GetLng(2658))
        Me.fam_lblAppYear.Text = LngSelect.LocalisationDb.GetLng(2784)
        Me._tooltip.SetToolTip(Me.fam_imgAppYear, LngSelect.LocalisationDb.GetLng(2784))
        Me.fam_lblTopEvPerYear.Text = LngSelect.LocalisationDb.GetLng(2788)
        Me._tooltip.SetToolTip(Me.fam_imgTopEvPerYear, LngSelect.LocalisationDb.GetLng(2788))
        Me.fam_lblTopClassYear.Text = LngSelect.LocalisationDb.GetLng(2802)
        Me._tooltip.SetToolTip(Me.fam_imgTopClassYear, LngSelect.LocalisationDb.GetLng(2802))
        Me.fam_lblTopCls.Text = LngSelect.LocalisationDb.GetLng(2392)
        Me._tooltip.SetToolTip(Me.fam_imgTopClass, LngSelect.LocalisationDb.GetLng(2392))

        ' Members
        Me.mem_lblCntrYear.Text = LngSelect.LocalisationDb.GetLng(2790)
        Me._tooltip.SetToolTip(Me.mem_imgCntrYear, LngSelect.LocalisationDb.GetLng(2790))
        Me.mem_lblCtrPie.Text = LngSelect.LocalisationDb.GetLng(2791)
        Me._tooltip.SetToolTip(Me.mem_imgCntrCake, LngSelect.LocalisationDb.GetLng(2791))
        Me.mem_lblPatYear.Text = LngSelect.LocalisationDb.GetLng(2660)
        Me._tooltip.SetToolTip(Me.mem_imgPatYear, LngSelect.LocalisationDb.GetLng(2660))
        Me.mem_lblAppYear.Text = LngSelect.LocalisationDb.GetLng(2785)
        Me._tooltip.SetToolTip(Me.mem_imgAppYear, LngSelect.LocalisationDb.GetLng(2785))
        Me.mem_lblRs.Text = LngSelect.LocalisationDb.GetLng(2787)
        Me._tooltip.SetToolTip(Me.mem_imgTopRs, LngSelect.LocalisationDb.GetLng(2787))
        ' The member tab reuses the two text ids of the family tab's class charts.
        Me.mem_lblTopClassYear.Text = LngSelect.LocalisationDb.GetLng(2802)
        Me._tooltip.SetToolTip(Me.mem_imgTopClassYear, LngSelect.LocalisationDb.GetLng(2802))
        Me.mem_lblTopClass.Text = LngSelect.LocalisationDb.GetLng(2392)
        Me._tooltip.SetToolTip(Me.mem_imgTopClass, LngSelect.LocalisationDb.GetLng(2392))

        ' All ten "to" labels between the year fields share one text id.
        Me.fam_lblToCtrPrYr.Text = LngSelect.LocalisationDb.GetLng(245)
        Me.fam_lblToFamPerSegPrYr.Text = LngSelect.LocalisationDb.GetLng(245)
        Me.fam_lblToPatPrYr.Text = LngSelect.LocalisationDb.GetLng(245)
        Me.fam_lblToApp.Text = LngSelect.LocalisationDb.GetLng(245)
        Me.fam_lblToEv.Text = LngSelect.LocalisationDb.GetLng(245)
        Me.fam_lblToTopClass.Text = LngSelect.LocalisationDb.GetLng(245)
        Me.mem_lblToCtrPrYr.Text = LngSelect.LocalisationDb.GetLng(245)
        Me.mem_lblToPatPrYr.Text = LngSelect.LocalisationDb.GetLng(245)
        Me.mem_lblToApp.Text = LngSelect.LocalisationDb.GetLng(245)
        Me.mem_lblTopClassTo.Text = LngSelect.LocalisationDb.GetLng(245)

        Me.btnOpen.Text = LngSelect.LocalisationDb.GetLng(2810)
        Me.cmdCancel.Text = LngSelect.LocalisationDb.GetLng(1999)
        Me.lblDate.Text = LngSelect.LocalisationDb.GetLng(1049)
        Me.optRead.Text = LngSelect.LocalisationDb.GetLng(2683)
        Me.optNotRel.Text = LngSelect.LocalisationDb.GetLng(2684)
        Me.optUnread.Text = LngSelect.LocalisationDb.GetLng(2685)
        Me.optAll.Text = LngSelect.LocalisationDb.GetLng(2680)
        Me.optSelected.Text = LngSelect.LocalisationDb.GetLng(2681)
        Me.optDisplayed.Text = LngSelect.LocalisationDb.GetLng(2682)

        Me.tabPgFam.Text = LngSelect.LocalisationDb.GetLng(2743)
        Me.tabPgMem.Text = LngSelect.LocalisationDb.GetLng(2744)
    End Sub


    ''' <summary>
    ''' Wird zum Formularaufbau ausgeführt
    ''' </summary>
    Private Sub FormAnalyse_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Translate is public and also called here, so captions are set on every load and can be
        ' refreshed later by calling it again.
        Me.Translate()
        ' ComboBeoxen füllen
        Me.fam_comboCountrysPerYear.Items.Add(LngSelect.My.Resources.strings.countries)
        Me.fam_comboCountrysPerYear.Items.Add(LngSelect.My.Resources.strings.priorityCountries)
        Me.fam_comboCountrysPerYear.SelectedIndex = 0

        Me.fam_comboCountrys.Items.Add(LngSelect.My.Resources.strings.countries)
        Me.fam_comboCountrys.Items.Add(LngSelect.My.Resources.strings.priorityCountries)
        Me.fam_comboCountrys.SelectedIndex = 0

        ' Index 0 maps to AutomaticClassification and 1 to UserClassification in the applicant
        ' handlers.
        Me.fam_comboApplicantsPerYear.Items.Add(LngSelect.My.Resources.strings.groupingAuto)
        Me.fam_comboApplicantsPerYear.Items.Add(LngSelect.My.Resources.strings.groupingManu)
        Me.fam_comboApplicantsPerYear.SelectedIndex = 0

        ' Literal codes, not translated; handlers pass SelectedIndex = 0 as a Boolean, so IPC
        ' gives True and CPC gives False.
        Me.fam_comboTopClassYear.Items.Add("IPC")
        Me.fam_comboTopClassYear.Items.Add("CPC")
        Me.fam_comboTopClassYear.SelectedIndex = 0

        Me.fam_ComboTopClass.Items.Add("IPC")
        Me.fam_ComboTopClass.Items.Add("CPC")
        Me.fam_ComboTopClass.SelectedIndex = 0

        ' ----------------------------------------------------
        Me.mem_comboCountrys.Items.Add(LngSelect.My.Resources.strings.countries)
        Me.mem_comboCountrys.SelectedIndex = 0

        Me.mem_comboCountrysPerYear.Items.Add(LngSelect.My.Resources.strings.countries)
        Me.mem_comboCountrysPerYear.SelectedIndex = 0

        Me.mem_comboApplicantsPerYear.Items.Add(LngSelect.My.Resources.strings.groupingAuto)
        Me.mem_comboApplicantsPerYear.Items.Add(LngSelect.My.Resources.strings.groupingManu)
        Me.mem_comboApplicantsPerYear.SelectedIndex = 0

        Me.mem_comboTopClassYear.Items.Add("IPC")
        Me.mem_comboTopClassYear.Items.Add("CPC")
        Me.mem_comboTopClassYear.SelectedIndex = 0

        Me.mem_comboTopClass.Items.Add("IPC")
        Me.mem_comboTopClass.Items.Add("CPC")
        Me.mem_comboTopClass.SelectedIndex = 0
        ' -----------------------------------------------------

        Me.comboDate.Items.Add(LngSelect.My.Resources.strings.filed)
        Me.comboDate.Items.Add(LngSelect.My.Resources.strings.published)
        Me.comboDate.Items.Add(LngSelect.My.Resources.strings.granted)
        Me.comboDate.Items.Add(LngSelect.My.Resources.strings.priority)
        Me.comboDate.Items.Add(LngSelect.My.Resources.strings.firstPublished)
        ' Sucht nach new DateType.priority
        Me.comboDate.SelectedIndex = 3

        ' Default range of twenty-one years ending one year before now: for a current year Y the
        ' from fields get Y-21 and the to fields Y-1. Each NumericUpDown needs Minimum and Maximum
        ' covering these values, or setting Value throws ArgumentOutOfRangeException.
        Dim l As Date = DateAdd(DateInterval.Year, -1, Date.Now)
        Dim intMaxYear As Integer = l.Year
        Dim intMinYear As Integer = intMaxYear - 20
        Me.fam_nudFromCntrYear.Value = intMinYear
        Me.fam_nudFromFamSegYear.Value = intMinYear
        Me.fam_nudFromPatYear.Value = intMinYear
        Me.fam_nudFromAppYear.Value = intMinYear
        Me.fam_nudFromEvYear.Value = intMinYear
        Me.fam_nudFromTopClassYear.Value = intMinYear
        Me.mem_nudFromCntrYear.Value = intMinYear
        Me.mem_nudFromPatYear.Value = intMinYear
        Me.mem_nudFromAppYear.Value = intMinYear
        Me.mem_nudFromTopClassYear.Value = intMinYear
        ' Ende des Zeitbereiches, also die upto and toDat. by year
        Me.fam_nudToCntrYear.Value = intMaxYear
        Me.fam_nudToFamSegYear.Value = intMaxYear
        Me.fam_nudToPatYear.Value = intMaxYear
        Me.fam_nudToAppYear.Value = intMaxYear
        Me.fam_nudToEvYear.Value = intMaxYear
        Me.fam_nudToTopClassYear.Value = intMaxYear
        Me.mem_nudToCntrYear.Value = intMaxYear
        Me.mem_nudToPatYear.Value = intMaxYear
        Me.mem_nudToAppYear.Value = intMaxYear
        Me.mem_nudToTopClassYear.Value = intMaxYear

        ' The help button shows a bold blue question mark; the resource text appears only as its
        ' tooltip.
        Me.btnHelp.Text = "?"
        Me.btnHelp.Font = New Font(Me.btnHelp.Font, FontStyle.Bold)
        Me.btnHelp.ForeColor = Color.Blue
        Me.btnHelp.TooltipText = LngSelect.My.Resources.strings.help
    End Sub

#Region "Functions for Controls"
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            ' Close raises FormClosing, which disposes the shared analysis object.
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub


    ' Family
#Region "Function for Control Group Family"
    ' Funktion zur Analyse 
    Private Sub imgCntrYear_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles fam_imgCntrYear.Click
        ' Creates the analysis object once per form and publishes it in Glob1.Analyse only if no
        ' object is there yet. The chart below is started through Glob1.Analyse, which is the same
        ' object unless another one was stored earlier.
        Try
            If _sipAnalyse Is Nothing Then
                _sipAnalyse = New ChartCreator.ChartCreator_Itf
            End If
            If Glob1.Analyse Is Nothing Then
                Glob1.Analyse = _sipAnalyse
            End If

            ' Stops before any work when no server result exists; CheckResultList shows the
            ' message itself.
            If CheckResultList() = False Then
                Exit Sub
            End If

            Dim lstMem As Integer() = Nothing

            ' lstMem stays Nothing for the All scope; otherwise the ids come from the main
            ' window's result list.
            If optAll.Checked = False Then
                lstMem = GetMemLst()
            End If
            Dim rlTyp As VelneZa.Analyse.CountryAnalise


            ' Combo index to country mode: 0 gives Countrys and 1 gives PrioCountrys.
            If Me.fam_comboCountrysPerYear.SelectedIndex = 0 Then
                rlTyp = VelneZa.Analyse.CountryAnalise.Countrys
            ElseIf Me.fam_comboCountrysPerYear.SelectedIndex = 1 Then
                rlTyp = VelneZa.Analyse.CountryAnalise.PrioCountrys
            ElseIf Me.fam_comboCountrysPerYear.SelectedIndex = 2 Then
                rlTyp = VelneZa.Analyse.CountryAnalise.NamedCountrys
            End If

            ' NumericUpDown values are Decimal; Convert.ToInt16 rounds them to Short and throws
            ' OverflowException outside its range, which the Catch reports.
            Dim fromYear As Short = Convert.ToInt16(fam_nudFromCntrYear.Value)
            Dim toYear As Short = Convert.ToInt16(fam_nudToCntrYear.Value)

            ' The wait cursor covers the chart call; the Catch resets it too, because an exception
            ' skips the reset after the call.
            Me.Cursor = Cursors.WaitCursor

            If optAll.Checked = True Then
                ' False marks a family-level chart; the member-tab handler passes True in this
                ' position with otherwise the same arguments.
                Glob1.Analyse.StartCcPerYear(Glob1.Search.serverTabId, fromYear, toYear, rlTyp, False, GetDateType, Nothing)
            Else
                Glob1.Analyse.StartCcPerYear(Glob1.Search.serverTabId, fromYear, toYear, rlTyp, False, GetDateType, lstMem)
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ' Funktion zur Analyse 
    Private Sub imgCntrCake_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fam_imgCntrCake.Click
        Try
            If _sipAnalyse Is Nothing Then
                _sipAnalyse = New ChartCreator.ChartCreator_Itf
            End If
            If Glob1.Analyse Is Nothing Then
                Glob1.Analyse = _sipAnalyse
            End If
            ' Unlike the per-year chart, this one calls _sipAnalyse directly; without a year
            ' range, only country mode, tab flag and scope are passed.
            If Me.CheckResultList() = False Then
                Exit Sub
            End If
            Dim rlTyp As VelneZa.Analyse.CountryAnalise


            ' Same combo-to-mode mapping as the per-year chart, read from fam_comboCountrys
            ' instead.
            If Me.fam_comboCountrys.SelectedIndex = 0 Then
                rlTyp = VelneZa.Analyse.CountryAnalise.Countrys
            ElseIf Me.fam_comboCountrys.SelectedIndex = 1 Then
                rlTyp = VelneZa.Analyse.CountryAnalise.PrioCountrys
            ElseIf Me.fam_comboCountrys.SelectedIndex = 2 Then
                rlTyp = VelneZa.Analyse.CountryAnalise.NamedCountrys
            End If
            Me.Cursor = Cursors.WaitCursor

            If optAll.Checked = True Then
                _sipAnalyse.CreateTopCountries(Glob1.Search.serverTabId, rlTyp, False, Nothing)
            Else
                ' Member ids are fetched only in the branch that is not All.
                Dim lstMem As Integer() = Me.GetMemLst
                _sipAnalyse.CreateTopCountries(Glob1.Search.serverTabId, rlTyp, False, lstMem)
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ' Funktion zur Analyse 
    Private Sub imgFamSeg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fam_imgFamSeg.Click
        Try
            If _sipAnalyse Is Nothing Then
                _sipAnalyse = New ChartCreator.ChartCreator_Itf
            End If
            If Glob1.Analyse Is Nothing Then
                Glob1.Analyse = _sipAnalyse
            End If

            ' A selected public segment is required instead of a search result; -1 means none is
            ' selected, and the user is sent to the segment list in the main window before
            ' returning.
            If Glob1.PubSgtPool.GetSelectedSegmentId = -1 Then
                MsgBox(LngSelect.My.Resources.strings.selectSegmentBeforeStartingAnalysis, MsgBoxStyle.Information, My.Application.Info.Title)
                Glob1.FormOverView.ShowPublicSegments(0, 0)
                Exit Sub
            End If

            Me.Cursor = Cursors.WaitCursor
            ' Segment chart without a year filter: years 0 and 0, True and AnalyseDate.NotSet. The
            ' last argument is False here and True in the pie handler, the only difference between
            ' the two calls.
            _sipAnalyse.CreateSegmentAnalyse(Glob1.PubSgtPool.GetSelectedSegmentId, 0, 0, True, VelneZa.Analyse.AnalyseDate.NotSet, False)
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ' Funktion zur Analyse 
    Private Sub imgFamSegPie_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fam_imgFamSegPie.Click
        Try
            If _sipAnalyse Is Nothing Then
                _sipAnalyse = New ChartCreator.ChartCreator_Itf
            End If
            If Glob1.Analyse Is Nothing Then
                Glob1.Analyse = _sipAnalyse
            End If

            If Glob1.PubSgtPool.GetSelectedSegmentId = -1 Then
                MsgBox(LngSelect.My.Resources.strings.selectSegmentBeforeStartingAnalysis, MsgBoxStyle.Information, My.Application.Info.Title)
                Glob1.FormOverView.ShowPublicSegments(0, 0)
                Exit Sub
            End If

            Me.Cursor = Cursors.WaitCursor
            _sipAnalyse.CreateSegmentAnalyse(Glob1.PubSgtPool.GetSelectedSegmentId, 0, 0, True, VelneZa.Analyse.AnalyseDate.NotSet, True)
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub


    ' Funktion zur Analyse 
    Private Sub imgFamSegYear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fam_imgFamSegYear.Click
        Try
            If _sipAnalyse Is Nothing Then
                _sipAnalyse = New ChartCreator.ChartCreator_Itf
            End If
            If Glob1.Analyse Is Nothing Then
                Glob1.Analyse = _sipAnalyse
            End If

            If Glob1.PubSgtPool.GetSelectedSegmentId = -1 Then
                MsgBox(LngSelect.My.Resources.strings.selectSegmentBeforeStartingAnalysis, MsgBoxStyle.Information, My.Application.Info.Title)
                Glob1.FormOverView.ShowPublicSegments(0, 0)
                Exit Sub
            End If

            ' The year variant of the segment chart passes the chosen range, False and the date
            ' from comboDate, instead of 0, 0, True and NotSet.
            Dim fromYear As Short = Convert.ToInt16(Me.fam_nudFromFamSegYear.Value)
            Dim toYear As Short = Convert.ToInt16(Me.fam_nudToFamSegYear.Value)

            Me.Cursor = Cursors.WaitCursor
            Dim sl As Long = Glob1.PubSgtPool.GetSelectedSegmentId

            _sipAnalyse.CreateSegmentAnalyse(sl, fromYear, toYear, False, GetDateType, False)


            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ' Funktion zur Analyse 
    Private Sub imgPatYear_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles fam_imgPatYear.Click
        Try
            If _sipAnalyse Is Nothing Then
                _sipAnalyse = New ChartCreator.ChartCreator_Itf
            End If
            If Glob1.Analyse Is Nothing Then
                Glob1.Analyse = _sipAnalyse
            End If

            If CheckResultList() = False Then
                Exit Sub
            End If
            Dim fromYear As Short = Convert.ToInt16(Me.fam_nudFromPatYear.Value)
            Dim toYear As Short = Convert.ToInt16(Me.fam_nudToPatYear.Value)
            Me.Cursor = Cursors.WaitCursor
            If optAll.Checked = True Then
                ' Arguments: result id, year range, False for the family tab, date type from
                ' comboDate and scope.
                _sipAnalyse.CreateTopPatentsPerYear(Glob1.Search.serverTabId, fromYear, toYear, False, GetDateType, Nothing)
            Else
                Dim lstMem As Integer() = Me.GetMemLst
                _sipAnalyse.CreateTopPatentsPerYear(Glob1.Search.serverTabId, fromYear, toYear, False, GetDateType, lstMem)
            End If

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    ' Funktion zur Analyse 
    Private Sub imgAppYear_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles fam_imgAppYear.Click
        Try
            If _sipAnalyse Is Nothing Then
                _sipAnalyse = New ChartCreator.ChartCreator_Itf
            End If
            If Glob1.Analyse Is Nothing Then
                Glob1.Analyse = _sipAnalyse
            End If

            If CheckResultList() = False Then
                Exit Sub
            End If

            Dim lstMem As Integer() = Nothing

            If optAll.Checked = False Then
                lstMem = GetMemLst()
            End If
            Dim app As VelneZa.Analyse.ApplicantAnalise

            ' Index 0 gives automatic grouping and 1 the user's grouping, matching the item order
            ' added in Load.
            If Me.fam_comboApplicantsPerYear.SelectedIndex = 0 Then
                app = VelneZa.Analyse.ApplicantAnalise.AutomaticClassification
            ElseIf Me.fam_comboApplicantsPerYear.SelectedIndex = 1 Then
                app = VelneZa.Analyse.ApplicantAnalise.UserClassification
            End If
            Dim fromYear As Short = Convert.ToInt16(Me.fam_nudFromAppYear.Value)
            Dim toYear As Short = Convert.ToInt16(Me.fam_nudToAppYear.Value)

            Me.Cursor = Cursors.WaitCursor
            If Me.optAll.Checked = True Then
                Glob1.Analyse.StartTopApplicantsPerYear(Glob1.Search.serverTabId, fromYear, toYear, app, False, GetDateType, Nothing)
            Else
                Glob1.Analyse.StartTopApplicantsPerYear(Glob1.Search.serverTabId, fromYear, toYear, app, False, GetDateType, lstMem)

            End If

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    ' Funktion zur Analyse 
    Private Sub imgTopEv_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fam_imgTopEv.Click
        Try
            If _sipAnalyse Is Nothing Then
                _sipAnalyse = New ChartCreator.ChartCreator_Itf
            End If
            If Glob1.Analyse Is Nothing Then
                Glob1.Analyse = _sipAnalyse
            End If
            If Me.CheckResultList() = False Then
                Exit Sub
            End If

            Dim lstMem As Integer() = Nothing

            If optAll.Checked = False Then
                lstMem = GetMemLst()
            End If

            Me.Cursor = Cursors.WaitCursor

            ' Two paths. When InternServerOption is not 1 and InternServerServices contains "127",
            ' family ids are fetched first and the chart is built from them on the user server;
            ' otherwise StartTopEv runs on the search result.
            If VelneZa.ServerUserOptions.UserOptions.InternServerOption <> 1 Then
                If VelneZa.ServerUserOptions.UserOptions.InternServerServices.Contains("127") Then

                    Dim fam() As Long
                    If Me.optAll.Checked Then
                        fam = Glob1.Analyse.GetFam(VelneZa.User.Login.ActiveUser, Glob1.Search.serverTabId, Nothing)
                    Else
                        fam = Glob1.Analyse.GetFam(VelneZa.User.Login.ActiveUser, Glob1.Search.serverTabId, lstMem)
                    End If

                    ' A Nothing result from GetFam is reported as a server error, and no chart
                    ' starts.
                    If Not fam Is Nothing Then
                        Glob1.Analyse.StartTopEvUserServer(VelneZa.User.Login.ActiveUser, Glob1.Search.serverTabId, fam)
                    Else
                        MsgBox("Server Error in Analyse", MsgBoxStyle.Critical)
                    End If
                    ' Exit Sub skips the search-result path, so the cursor is reset here; the
                    ' later reset is not reached.
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
            End If

            If Me.optAll.Checked Then
                ' This chart uses AnalyseDate.Filed and years 0, 0 whatever comboDate shows. The
                ' per-year handler passes True, the chosen date and a range instead.
                Glob1.Analyse.StartTopEv(Glob1.Search.serverTabId, False, VelneZa.Analyse.AnalyseDate.Filed, Nothing, 0, 0)
            Else
                Glob1.Analyse.StartTopEv(Glob1.Search.serverTabId, False, VelneZa.Analyse.AnalyseDate.Filed, lstMem, 0, 0)
            End If

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message)
        End Try
    End Sub

#End Region

#End Region

#Region "Remaining charts, scope and date"

    ''' <summary>
    ''' Creates the shared analysis object on first use, as the handlers above do.
    ''' </summary>
    Private Sub InitAnalyse()
        ' Glob1.Analyse keeps any object stored earlier, so _sipAnalyse and Glob1.Analyse can
        ' differ; calls through each then reach different objects.
        If _sipAnalyse Is Nothing Then
            _sipAnalyse = New ChartCreator.ChartCreator_Itf
        End If
        If Glob1.Analyse Is Nothing Then
            Glob1.Analyse = _sipAnalyse
        End If
    End Sub

    ''' <summary>
    ''' False, with a message, when there is no search result on the server to analyse.
    ''' </summary>
    Public Function CheckResultList() As Boolean
        ' serverTabId 0 counts as no result; any other value is accepted without asking the
        ' server.
        If Glob1.Search.serverTabId = 0 Then
            MsgBox("No valid SearchResult for Analyse", MsgBoxStyle.Critical, Application.ProductName)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' The member ids of the scope chosen by the option buttons, from the result list of the main
    ''' window; Nothing for all results.
    ''' </summary>
    Public Function GetMemLst() As Integer()
        ' The first checked option wins. With optAll, or none of these checked, the result is
        ' Nothing, which is the same value the handlers pass for All.
        If optSelected.Checked Then Return Glob1.FormOverView.GetSelMemIds()
        If optDisplayed.Checked Then Return Glob1.FormOverView.GetVisibleMemIds()
        If optRead.Checked Then Return Glob1.FormOverView.GetReadMemIds()
        If optNotRel.Checked Then Return Glob1.FormOverView.GetNotRelMemIds()
        If optUnread.Checked Then Return Glob1.FormOverView.GetUnReadMemIds()
        Return Nothing
    End Function

    ''' <summary>
    ''' The date chosen in comboDate; its items are in the order of AnalyseDate.
    ''' </summary>
    Public Function GetDateType() As VelneZa.Analyse.AnalyseDate
        ' Example: the default index 3 set in Load becomes the AnalyseDate member whose value is
        ' 3; adding or reordering combo items changes which date is sent.
        Return CType(Me.comboDate.SelectedIndex, VelneZa.Analyse.AnalyseDate)
    End Function

    ''' <summary>
    ''' Runs one chart for the member list of the chosen scope (Nothing for all results).
    ''' </summary>
    Private Sub RunChart(ByVal chart As Action(Of Integer()))
        ' Same sequence as the early family handlers. The lambda reads its own controls only when
        ' invoked here inside the Try, so conversion errors in it are reported too.
        Try
            InitAnalyse()
            If CheckResultList() = False Then
                Exit Sub
            End If
            Dim lstMem As Integer() = Nothing
            If optAll.Checked = False Then
                lstMem = GetMemLst()
            End If
            Me.Cursor = Cursors.WaitCursor
            ' The chart runs synchronously; the cursor resets once it returns.
            chart(lstMem)
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub fam_imgTopClass_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fam_imgTopClass.Click
        ' The first argument, False, marks the family tab; the second is True for IPC, from combo
        ' index 0.
        RunChart(Sub(lstMem) Glob1.Analyse.CreateTopIpc(False, Me.fam_ComboTopClass.SelectedIndex = 0, Glob1.Search.serverTabId, lstMem))
    End Sub

    Private Sub fam_imgTopClassYear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fam_imgTopClassYear.Click
        ' The argument order differs from the other per-year calls: the result id comes last,
        ' after lstMem.
        RunChart(Sub(lstMem) Glob1.Analyse.CreateTopIpcPerYear(False, Convert.ToInt16(Me.fam_nudFromTopClassYear.Value), Convert.ToInt16(Me.fam_nudToTopClassYear.Value), Me.fam_comboTopClassYear.SelectedIndex = 0, GetDateType, lstMem, Glob1.Search.serverTabId))
    End Sub

    Private Sub fam_imgTopRs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fam_imgTopRs.Click
        ' False gives the family-level legal status chart; the member handler passes True.
        RunChart(Sub(lstMem) Glob1.Analyse.CreateTopLegalStatus(Glob1.Search.serverTabId, False, lstMem))
    End Sub

    ''' <summary>
    ''' Evaluations per year; like imgTopEv_Click, through the user server when service 127 is on.
    ''' </summary>
    Private Sub fam_imgTopEvPerYear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fam_imgTopEvPerYear.Click
        ' The range is read once and captured by the lambda below.
        Dim fromYear As Short = Convert.ToInt16(Me.fam_nudFromEvYear.Value)
        Dim toYear As Short = Convert.ToInt16(Me.fam_nudToEvYear.Value)
        RunChart(Sub(lstMem)
                     ' Same server switch as imgTopEv_Click, but GetFamYear returns FamYear
                     ' entries for the range, date type and scope, and the user-server chart is
                     ' built from those.
                     If VelneZa.ServerUserOptions.UserOptions.InternServerOption <> 1 AndAlso VelneZa.ServerUserOptions.UserOptions.InternServerServices.Contains("127") Then
                         Dim famPrio() As VelneZa.Analyse.FamYear = Glob1.Analyse.GetFamYear(VelneZa.User.Login.ActiveUser, Glob1.Search.serverTabId, fromYear, toYear, GetDateType, lstMem)
                         If famPrio Is Nothing Then
                             MsgBox("Server Error in Analyse", MsgBoxStyle.Critical)
                         Else
                             Glob1.Analyse.StartTopEvPerYearUserServer(VelneZa.User.Login.ActiveUser, Glob1.Search.serverTabId, famPrio)
                         End If
                     Else
                         ' Without the server service, StartTopEv runs with True and the chosen
                         ' range and date, unlike the fixed call in imgTopEv_Click.
                         Glob1.Analyse.StartTopEv(Glob1.Search.serverTabId, True, GetDateType, lstMem, fromYear, toYear)
                     End If
                 End Sub)
    End Sub

    Private Sub mem_imgCntrYear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mem_imgCntrYear.Click
        ' Member-tab calls pass True where family calls pass False; the country mode is fixed to
        ' Countrys.
        RunChart(Sub(lstMem) Glob1.Analyse.StartCcPerYear(Glob1.Search.serverTabId, Convert.ToInt16(Me.mem_nudFromCntrYear.Value), Convert.ToInt16(Me.mem_nudToCntrYear.Value), VelneZa.Analyse.CountryAnalise.Countrys, True, GetDateType, lstMem))
    End Sub

    Private Sub mem_imgCntrCake_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mem_imgCntrCake.Click
        RunChart(Sub(lstMem) Glob1.Analyse.CreateTopCountries(Glob1.Search.serverTabId, VelneZa.Analyse.CountryAnalise.Countrys, True, lstMem))
    End Sub

    Private Sub mem_imgPatYear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mem_imgPatYear.Click
        RunChart(Sub(lstMem) Glob1.Analyse.CreateTopPatentsPerYear(Glob1.Search.serverTabId, Convert.ToInt16(Me.mem_nudFromPatYear.Value), Convert.ToInt16(Me.mem_nudToPatYear.Value), True, GetDateType, lstMem))
    End Sub

    Private Sub mem_imgAppYear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mem_imgAppYear.Click
        ' Starts at automatic grouping; only index 1 switches to the user's grouping, so any other
        ' index keeps automatic.
        Dim app As VelneZa.Analyse.ApplicantAnalise = VelneZa.Analyse.ApplicantAnalise.AutomaticClassification
        If Me.mem_comboApplicantsPerYear.SelectedIndex = 1 Then app = VelneZa.Analyse.ApplicantAnalise.UserClassification
        RunChart(Sub(lstMem) Glob1.Analyse.StartTopApplicantsPerYear(Glob1.Search.serverTabId, Convert.ToInt16(Me.mem_nudFromAppYear.Value), Convert.ToInt16(Me.mem_nudToAppYear.Value), app, True, GetDateType, lstMem))
    End Sub

    Private Sub mem_imgTopRs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mem_imgTopRs.Click
        RunChart(Sub(lstMem) Glob1.Analyse.CreateTopLegalStatus(Glob1.Search.serverTabId, True, lstMem))
    End Sub

    Private Sub mem_imgTopClass_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mem_imgTopClass.Click
        RunChart(Sub(lstMem) Glob1.Analyse.CreateTopIpc(True, Me.mem_comboTopClass.SelectedIndex = 0, Glob1.Search.serverTabId, lstMem))
    End Sub

    Private Sub mem_imgTopClassYear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mem_imgTopClassYear.Click
        RunChart(Sub(lstMem) Glob1.Analyse.CreateTopIpcPerYear(True, Convert.ToInt16(Me.mem_nudFromTopClassYear.Value), Convert.ToInt16(Me.mem_nudToTopClassYear.Value), Me.mem_comboTopClassYear.SelectedIndex = 0, GetDateType, lstMem, Glob1.Search.serverTabId))
    End Sub

    ''' <summary>
    ''' Opens a saved chart file.
    ''' </summary>
    Private Sub btnOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        Try
            ' InitAnalyse runs only after a file is chosen, so cancelling the dialog creates
            ' nothing; the file is opened through _sipAnalyse.
            If Me.OpenFileDialog1.ShowDialog(Me) = DialogResult.OK Then
                InitAnalyse()
                _sipAnalyse.Open(Me.OpenFileDialog1.FileName)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Handles both the button and HelpRequested, so pressing F1 on the form opens the same help
    ''' topic.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click, Me.HelpRequested
        Try
            VelneZa.HelpLink.OpenHelp("G_Lnk_Help_Search4ip_")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

#End Region

End Class
End Namespace
