' Fetches top-segment entries for a segment id and date range and draws one of three chart kinds.
' The chart's segment and segment-per-year events are re-raised to callers. The constructor
' creates the chart creator, and Start recreates it if it is Nothing.
Imports VelneZa
Public Class SegmentAnalyse
    Private WithEvents crtr As ChartCreator
    Public Event segment(ByVal segmId As Integer)
    Public Event segmentPerYear(ByVal segmId As Integer, ByVal year As Short)

    Sub New()
        crtr = New ChartCreator
    End Sub
    Public Sub Start(ByVal segmentId As Long, ByVal startYear As Long, ByVal endYear As Long, ByVal withoutYears As Boolean, ByVal dateType As Analyse.AnalyseDate, ByVal asPieDiagramm As Boolean)
        Dim res As New List(Of Analyse.AnalyseEntry)
        Dim serverTopSegments As New VelneZa.SpecificClasses.Analyse.ServerTopSegments
        Dim failed As Boolean
        ' failed is the negation of the server call's result. A false return shows a message box
        ' and leaves the chart untouched.
        failed = Not serverTopSegments.GetTopSegments(segmentId, startYear, endYear, withoutYears, dateType, res)
        If failed Then
            MsgBox("Server Error in Analyse")
            Exit Sub
        End If
        If crtr Is Nothing Then
            crtr = New ChartCreator
        End If

        ' When withoutYears is true, asPieDiagramm chooses between a segment pie and a plain
        ' segment chart. When it is false, a per-year chart is built using dateType, and
        ' asPieDiagramm is ignored.
        If withoutYears Then
            If asPieDiagramm Then
                crtr.CreateSegmAnlChartSimplePie(res, GlobalDeclarations.ChartType.MemPerSegPie)
            Else

                crtr.CreateSegmAnlChartSimple(res, GlobalDeclarations.ChartType.MemPerSeg)

            End If
        Else
            'Create chart
            crtr.CreateSegmAnlChart(res, dateType, GlobalDeclarations.ChartType.MemPerSegPerYear)
        End If
    End Sub
    Private Sub segmSearch(ByVal segmId As Integer) Handles crtr.segment
        RaiseEvent segment(segmId)
    End Sub
    ''' <summary>
    ''' Passes the segment id and year through unchanged.
    ''' </summary>
    Private Sub segmPerYearSearch(ByVal segmId As Integer, ByVal year As Short) Handles crtr.segmentPerYear
        RaiseEvent segmentPerYear(segmId, year)
    End Sub
End Class
