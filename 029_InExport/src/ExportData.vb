Imports System.IO.Compression
Public Class ExportData

    ''' <summary>
    ''' Calculates the end of the opposition period for a publication
    ''' </summary>
    Public Shared Function GetOppositionDate(pubDate As Date, cc As String, kd As String) As String
        Dim monthToAdd As Integer = 0
        ' Upper-cased and trimmed so " de " matches "DE"; a Nothing country or kind code throws
        ' here.
        cc = cc.ToUpper().Trim
        kd = kd.ToUpper().Trim

        ' Only DE B3/B4, EP B1/B2 and AT B/B1/B2 get a period; any other pair leaves monthToAdd at
        ' 0 and returns "-".
        If cc = "DE" And (kd = "B3" Or kd = "B4") Then
            'auf Basis DE B3 und B4
            Dim cutoffDate As Date
            Date.TryParse("2013-12-31", cutoffDate)
            ' The comparison is strict, so a publication dated 2013-12-31 gets 3 months.
            If pubDate > cutoffDate Then
                'seit dem 1. 1. 2014 gelten nur nachfolgende Einsprüche DE PATENTANMELDUNG 9 Monate
                monthToAdd = 9
            Else
                'für vor dem 1. 1. 2014 bekanntgemachte PAtentschriften bleiben hingegen 
                'Patenteinsprüche DE2 NACH der Patenterteilung DE PATENTSCHRIFT weiterhin bis zum 
                'Ablauf der neunmonatigen Einspruchsfrist nach Veröffentlichung des Hinweises auf die 
                'Erteilung des Patents im Patentblatt möglich. Neue nachschiebende Einsprüche können aber 
                'nicht mehr gestellt werden.
                monthToAdd = 3
            End If
        ElseIf cc = "EP" And (kd = "B1" Or kd = "B2") Then
            monthToAdd = 9
        ElseIf cc = "AT" And (kd = "B" Or kd = "B1" Or kd = "B2") Then
            monthToAdd = 4
        End If

        Dim pubDateOutput As String

        If monthToAdd = 0 Then
            pubDateOutput = "-"
        Else
            ' DateAdd clamps to the month end: 2014-05-31 plus 9 months gives 2015-02-28. CStr
            ' formats it in the current culture.
            pubDateOutput = CStr(DateAdd(DateInterval.Month, monthToAdd, pubDate))
            pubDateOutput = pubDateOutput.ToString.Trim

        End If

        Return pubDateOutput

    End Function

End Class
