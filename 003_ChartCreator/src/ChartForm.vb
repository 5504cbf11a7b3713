Imports System.Windows.Forms.DataVisualization.Charting

''' <summary>
''' The window of one chart that ChartCreator builds: the chart fills the window, and below it the
''' values can be exported to Excel (029's ChartExport). A click on a column, area or slice is
''' raised as the event of the chart's kind (the country, folder, year, applicant, legal status or
''' evaluation clicked), which ChartCreator passes on as a search request.
''' </summary>
Public Class ChartForm
    Inherits Common.Forms.SipSimpleForm

    Public Event ccPerYear(ByVal ccId As Integer, ByVal year As Short, ByVal svrTabId As Long)
    Public Event segment(ByVal segmId As Integer)
    Public Event segmentPerYear(ByVal segmId As Integer, ByVal year As Short)
    Public Event memPerYear(ByVal year As Short, ByVal svrTabId As Long)
    Public Event appPerYear(ByVal atId As Long, ByVal year As Short, ByVal svrTabId As Long)
    Public Event rsSearch(ByVal rs As String, ByVal svrTabId As Long)
    Public Event evalSearch(ByVal eval As String, ByVal svrTabId As Long)
    Public Event evalPerYearSearch(ByVal eval As String, ByVal year As Short, ByVal svrTabId As Long)

    ''' <summary>
    ''' True when the points are running totals over the years; the Excel export then writes the
    ''' totals as they are drawn.
    ''' </summary>
    Public CummulatedChart As Boolean

    Private ReadOnly _svrTabId As Long
    Private ReadOnly _chartType As ChartType
    Private WithEvents _chart As Chart
    Private WithEvents btnExcelExport As LngSelect.LocalisedControls.SipSimpleButton
    Private WithEvents btnClose As LngSelect.LocalisedControls.SipSimpleButton

    Public Sub New(ByVal svrTabId As Long, ByVal chrtType As ChartType)
        MyBase.New()
        _svrTabId = svrTabId
        _chartType = chrtType

        _chart = New Chart
        _chart.Dock = DockStyle.Fill
        _chart.Legends.Add(New Legend("Default"))

        btnClose = New LngSelect.LocalisedControls.SipSimpleButton
        btnClose.LngId = 1999
        btnClose.Size = New Size(120, 23)
        btnClose.Dock = DockStyle.Right
        btnExcelExport = New LngSelect.LocalisedControls.SipSimpleButton
        btnExcelExport.Text = "Excel"
        btnExcelExport.Size = New Size(120, 23)
        btnExcelExport.Dock = DockStyle.Left

        Dim pnl As New Panel
        pnl.Dock = DockStyle.Bottom
        pnl.Height = 31
        pnl.Padding = New Padding(4)
        pnl.Controls.Add(btnExcelExport)
        pnl.Controls.Add(btnClose)

        Controls.Add(_chart)
        Controls.Add(pnl)
        Size = New Size(900, 600)
        StartPosition = FormStartPosition.CenterScreen
        RememberPosition = False
    End Sub

    Public ReadOnly Property Chart() As Chart
        Get
            Return _chart
        End Get
    End Property

    ''' <summary>
    ''' Spaces the X axis so that its labels fit the chart's width, one label about every 40 pixels;
    ''' a chart without axis labels (the pies) keeps its axis as it is.
    ''' </summary>
    Public Sub setInterval()
        If _chart.ChartAreas.Count = 0 Then Return
        Dim labels As Integer = _chart.ChartAreas(0).AxisX.CustomLabels.Count
        If labels = 0 Then Return
        _chart.ChartAreas(0).AxisX.Interval = Math.Max(1, Math.Ceiling(labels * 40 / Math.Max(1, _chart.Width)))
    End Sub

    Private Sub ChartForm_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        If _chart IsNot Nothing Then setInterval()
    End Sub

    ''' <summary>
    ''' The year under a point: the text of the axis label at the point's X position (the charts
    ''' put their first point at X = 1 under the first label).
    ''' </summary>
    Private Function YearOf(ByVal pnt As DataPoint) As Short
        Return CShort(_chart.ChartAreas(0).AxisX.CustomLabels(CInt(pnt.XValue) - 1).Text)
    End Function

    Private Sub _chart_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _chart.MouseClick
        Try
            Dim hit As HitTestResult = _chart.HitTest(e.X, e.Y)
            If hit.ChartElementType <> ChartElementType.DataPoint OrElse hit.Series Is Nothing Then Return
            Dim srs As Series = hit.Series
            Dim pnt As DataPoint = srs.Points(hit.PointIndex)

            Select Case _chartType
                Case ChartType.MemPerCcPerYear
                    RaiseEvent ccPerYear(CInt(srs.AxisLabel), YearOf(pnt), _svrTabId)
                Case ChartType.MemPerSeg, ChartType.MemPerSegPie
                    RaiseEvent segment(CInt(GlobModule.Glob.SimpleSegmIdLst(CInt(pnt.XValue) - 1).Id))
                Case ChartType.MemPerSegPerYear
                    RaiseEvent segmentPerYear(CInt(srs.AxisLabel), YearOf(pnt))
                Case ChartType.MemPerYear
                    RaiseEvent memPerYear(YearOf(pnt), _svrTabId)
                Case ChartType.AppPerYear
                    RaiseEvent appPerYear(CLng(srs.AxisLabel), YearOf(pnt), _svrTabId)
                Case ChartType.RsPie
                    RaiseEvent rsSearch(pnt.AxisLabel, _svrTabId)
                Case ChartType.EvalPie
                    RaiseEvent evalSearch(pnt.AxisLabel, _svrTabId)
                Case ChartType.EvalPerYear
                    RaiseEvent evalPerYearSearch(srs.Name, YearOf(pnt), _svrTabId)
            End Select
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnExcelExport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExcelExport.Click
        Dim errMsg As String = ""
        Dim export As New InExport.Analyse.ChartExport
        export.Start(_chart, errMsg, CummulatedChart)
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Close()
    End Sub

End Class
