' Holds analysis results as plain data: named counts with per-year breakdowns, legal-status
' tallies, per-year country and classification counts, and export rows. The computed members sum
' or take a maximum over their own lists. Nothing here fills those lists, so results depend on
' callers populating them first.
Namespace Types.Analyse
Public Class AnalyseEntry
    Public Property Id() As Long
    Public Property Name() As String
    Public Property Count() As Long
    Public Property MaxCount() As Long

    Public Property Years As New List(Of YearEntry)

    ''' <summary>
    ''' Sums Count over Years, independent of the stored Count property; an empty list gives 0. E.g.
    ''' years with counts 3 and 5 give 8.
    ''' </summary>
    Public Function GetCountFromYears() As Long
        Return Years.Sum(Function(year) year.Count)
    End Function

    Public Class YearEntry
        Public Property Year As Long
        Public Property Count As Long
    End Class
End Class

Public Class AnalyseLegalStatusEntry
    Inherits AnalyseEntry
    Public Property DeadCount() As Long
    Public Property GrantedCount() As Long
    Public Property PublishedCount() As Long
    Public Property UtilityModelCount() As Long
End Class

Public Class CountriesPerYearsYear
    Public year As Integer
    Public ccLst As New List(Of CountriesPerYearCountry)
    Public maximum As Integer

    ''' <summary>
    ''' Raises maximum to the largest cnt among countries whose use is True. It never lowers it, so
    ''' it starts from whatever maximum already holds (0 for a new object). Calling it again after a
    ''' country is removed keeps the old peak.
    ''' </summary>
    Public Sub findMax()
        For Each cc As CountriesPerYearCountry In ccLst
            If cc.use Then
                If maximum < cc.cnt Then
                    maximum = cc.cnt
                End If
            End If
        Next
    End Sub


    Public Class CountriesPerYearCountry
        Public ccId As Short
        Public cnt As Integer
        Public ccNme As String
        Public use As Boolean = False
    End Class
End Class


Public Class LegalStatusEntry
    Public Published As Long
    Public Granted As Long
    Public Dead As Long
    Public Utility As Long
End Class

Public Class ClassPerYearEty
    Public id As Long
    Public years As New List(Of IpcYearEty)
    ''' <summary>
    ''' Sums cnt over years on each read; an empty list gives 0.
    ''' </summary>
    Public ReadOnly Property GetAllYearsCummulated() As Long
        Get
            Dim result As Long = 0
            For Each y As IpcYearEty In years
                result += y.cnt
            Next
            Return result
        End Get
    End Property
    Public use As Boolean = False
    Public ipc As Object

    Public Class IpcYearEty
        Public year As Short
        Public cnt As Long
    End Class
End Class

Public Class ClassEty
    Public IpcId As Integer
    Public IpcText As String
    Public IpcName As String
    Public Cnt As Long
    Public MaxVal As Long
    Public Use As Boolean
    Public ipc As Object
End Class

Public Class FamYear
    Public FamId As Long
    Public PrioYear As Short
End Class

Public Class ClassificationExport
    Public Cls As String
    Public Dsc As String
    Public Cnt As Long
    Public TotalCnt As String
End Class

Public Class Options
    Public nme As String
    Public id As Long
    Public hex As String
End Class
End Namespace
