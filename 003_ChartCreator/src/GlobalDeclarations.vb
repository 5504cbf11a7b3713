''' <summary>
''' Bundles a public window handle, a public list of analysis entries and the ChartType enumeration
''' of chart kinds.
''' </summary>
Public Class GlobalDeclarations
    Public Own As System.Windows.Forms.IWin32Window
    Public SimpleSegmIdLst As List(Of VelneZa.Analyse.AnalyseEntry)

    ''' <summary>
    ''' SavedChart is first, so it has value 0 and is the default of any unassigned ChartType.
    ''' </summary>
    Public Enum ChartType
        SavedChart
        MemPerCcPerYear
        MemPerSeg
        MemPerSegPie
        MemPerSegPerYear
        MemPerYear
        AppPerYear
        EvalPie
        EvalPerYear
        RsPie
        CountryPie
        ClassifPerYear
        Classif
    End Enum
End Class
