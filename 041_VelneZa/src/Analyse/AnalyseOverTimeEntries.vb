Namespace Analyse
    Public Class CountriesPerYearsYear
        ''' <summary>
        ''' year is Int32 here but Int16 in IpcYearEty and FamYear, so values copied between them
        ''' must fit Int16's range, up to 32767.
        ''' </summary>
        Public year As Int32

        Public ccLst As New List(Of CountriesPerYearCountry)
        Public maximum As Int32

        ''' <summary>
        ''' Raises maximum to the largest cnt among entries whose use flag is set. It never lowers
        ''' it, so a larger value set earlier survives. Example: flags True, False, True with cnt 4,
        ''' 9, 6, starting from a maximum of 0, give 6.
        ''' </summary>
        Public Sub findMax()
            For Each cc In ccLst
                If cc.use Then
                    If Me.maximum < cc.cnt Then
                        Me.maximum = cc.cnt
                    End If
                End If
            Next
        End Sub

        Public Class CountriesPerYearCountry
            Public ccId As Int16
            Public cnt As Int32
            Public ccNme As String
            ''' <summary>
            ''' Starts False, so findMax ignores a country until a caller sets use.
            ''' </summary>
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
        Public use As Boolean = False
        Public ipc As Object

        ''' <summary>
        ''' Recomputes the sum of cnt over years on each read; an empty list gives 0.
        ''' </summary>
        Public ReadOnly Property GetAllYearsCummulated As Long
            Get
                Dim cnt As Long = 0
                For Each y In years
                    cnt = y.cnt + cnt
                Next
                Return cnt
            End Get
        End Property

        Public Class IpcYearEty
            Public year As Int16
            Public cnt As Long

        End Class
    End Class

    Public Class ClassEty
        Public IpcId As Int32
        Public IpcText As String
        Public IpcName As String
        Public Cnt As Int64
        Public MaxVal As Int64
        Public Use As Boolean
        Public ipc As Object
    End Class

    Public Class FamYear
        Public FamId As Int64
        Public PrioYear As Int16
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
