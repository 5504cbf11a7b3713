''' <summary>
''' Orders analysis data for charting, using nested comparers meant to be passed to a sort call. The
''' comparers on AnalyseEntry put entries with a larger GetCountFromYears first. The year comparer
''' puts YearEntry items in ascending Year order. Equal keys return 0, so a sort may leave tied
''' items in any order.
''' </summary>
Public Class ChartCreatorICompare

    Public Class SegmentEntryComparer
        Implements IComparer(Of VelneZa.Analyse.AnalyseEntry)
        Public Function Compare(x As VelneZa.Analyse.AnalyseEntry, y As VelneZa.Analyse.AnalyseEntry) As Integer Implements System.Collections.Generic.IComparer(Of VelneZa.Analyse.AnalyseEntry).Compare

            ' Descending by count: with x at 5 and y at 3 this returns -1, so x sorts ahead of y.
            If x.GetCountFromYears > y.GetCountFromYears Then
                Return -1
            ElseIf y.GetCountFromYears > x.GetCountFromYears Then
                Return 1
            Else
                Return 0
            End If

        End Function


    End Class

    Public Class AppEtyComparer
        Implements IComparer(Of VelneZa.Analyse.AnalyseEntry)
        Public Function Compare(x As VelneZa.Analyse.AnalyseEntry, y As VelneZa.Analyse.AnalyseEntry) As Integer Implements System.Collections.Generic.IComparer(Of VelneZa.Analyse.AnalyseEntry).Compare
            ' Same descending rule as SegmentEntryComparer, so either comparer gives the same
            ' order.
            If x.GetCountFromYears > y.GetCountFromYears Then
                Return -1
            ElseIf y.GetCountFromYears > x.GetCountFromYears Then
                Return 1
            Else
                Return 0
            End If
        End Function

    End Class

    Public Class EvEtyYearComparer
        Implements IComparer(Of VelneZa.Analyse.AnalyseEntry.YearEntry)
        Public Function Compare(x As VelneZa.Analyse.AnalyseEntry.YearEntry, y As VelneZa.Analyse.AnalyseEntry.YearEntry) As Integer Implements System.Collections.Generic.IComparer(Of VelneZa.Analyse.AnalyseEntry.YearEntry).Compare
            ' Ascending, unlike the count comparers: a Year of 2 against 5 returns -1, so earlier
            ' years come first.
            If x.Year < y.Year Then
                Return -1
            ElseIf y.Year < x.Year Then
                Return 1
            Else
                Return 0
            End If
        End Function


    End Class

    Public Class EvEntryComparer
        Implements IComparer(Of VelneZa.Analyse.AnalyseEntry)
        Public Function Compare(x As VelneZa.Analyse.AnalyseEntry, y As VelneZa.Analyse.AnalyseEntry) As Integer Implements System.Collections.Generic.IComparer(Of VelneZa.Analyse.AnalyseEntry).Compare
            ' Also descending by count; ties fall through to 0.
            If x.GetCountFromYears > y.GetCountFromYears Then
                Return -1
            ElseIf y.GetCountFromYears > x.GetCountFromYears Then
                Return 1
            Else
                Return 0
            End If
        End Function

    End Class

End Class
