' Fetches per-year patent counts for a server tab between startYear and endYear, using the chosen
' date type, and draws them as a chart. A year picked in the chart is forwarded, together with the
' tab id, through MemPerYear.
Imports VelneZa
Imports VelneZa.SpecificClasses.Analyse

Public Class PatentsPerYearAnalyse
    Public Event MemPerYear(ByVal year As Short, ByVal svrTabId As Long)

    Public Sub Start(ByVal svrTabId As Long, ByVal startYear As Int64, _
                     ByVal endYear As Int64, ByVal isMemberbased As Boolean, _
                     ByVal dteType As VelneZa.Analyse.AnalyseDate, Optional memLst() As Integer = Nothing)

        Dim serverPatentsPerYearRes As New List(Of Analyse.AnalyseEntry)

        ' memLst defaults to Nothing and is passed straight through along with isMemberbased. The
        ' result list is read only if the call reports success.
        Dim success = _svrTopPatents.GetPatentsPerYear(svrTabId, isMemberbased, startYear, endYear, _
                                                serverPatentsPerYearRes, dteType, memLst)

        If Not success Then
            Dim msg As New Common.Forms.DialogBox
            msg.ShowError("Server Error in Analyse")
            Return
        End If

        ' Because the field is declared WithEvents, a newly assigned creator is wired to
        ' MemPerYearSearch automatically.
        If _chrtCreatr Is Nothing Then
            _chrtCreatr = New ChartCreator()
        End If

        _chrtCreatr.CreateMemPerYearChart(serverPatentsPerYearRes, isMemberbased, dteType, svrTabId)
    End Sub

    Private Sub MemPerYearSearch(ByVal year As Short, ByVal svrTabId As Long) Handles _chrtCreatr.memPerYear
        RaiseEvent MemPerYear(year, svrTabId)
    End Sub
    Private ReadOnly _svrTopPatents As New ServerTopPatentsPerYear
    Private WithEvents _chrtCreatr As New ChartCreator
End Class
