Imports Common.Forms
Imports VelneZa

''' <summary>
''' Loads an evaluation string from the server and hands it to ChartCreator_Itf to build a
''' top-ranking chart, then passes its search events on to this class's own listeners.
''' </summary>
Public Class TopEvaluation
    Private svrTopEv As New ServerTopEvaluation

    Public Event evalSearch(ByVal eval As String, ByVal svrTabId As Long)
    Public Event evalPerYearSearch(ByVal eval As String, ByVal year As Int16, ByVal svrTabId As Long)

    Private WithEvents _creator As ChartCreator_Itf

    Sub New()
        _creator = New ChartCreator_Itf()

    End Sub

    Public Sub Start(ByVal isYearChart As Boolean, ByVal dteType As Analyse.AnalyseDate, ByVal memLst() As Integer, ByVal startYear As Int64, ByVal endYear As Int64, ByVal serverTabId As Long)
        Dim eval As String = ""
        'load the eval from the server
        If svrTopEv Is Nothing Then svrTopEv = New ServerTopEvaluation
        If isYearChart Then
            ' Uses Or, so both sides are evaluated. A failed call or an empty evaluation shows the
            ' error and exits before any chart is built.
            If Not svrTopEv.GetServerEvaluationsPerYear(serverTabId, startYear, endYear, eval, dteType, memLst) Or eval = "" Then
                Dim frm As New DialogBox : frm.ShowError("Server Error in Analyse") : Exit Sub
            End If
        Else
            If Not svrTopEv.GetServerEvaluations(serverTabId, eval, memLst) Or eval = "" Then
                Dim frm As New DialogBox : frm.ShowError("Server Error in Analyse") : Exit Sub
            End If
        End If

        ' Reassigning a WithEvents field moves the Handles bindings to the new instance. The
        ' previous creator's events no longer reach this class.
        _creator = New ChartCreator_Itf()
        _creator.CreateTopEval(eval, serverTabId, isYearChart, dteType)

    End Sub

    ''' <summary>
    ''' Get a list of years with descending priority for the provided fam ids
    ''' </summary>
    Public Function GetFamYear(ByVal startYear As Int16, ByVal endYear As Int16, ByVal dteType As Analyse.AnalyseDate, ByVal memLst() As Integer, ByVal serverTabId As Long) As Analyse.FamYear()
        If svrTopEv Is Nothing Then svrTopEv = New ServerTopEvaluation
        Return svrTopEv.GetFamYear(serverTabId, startYear, endYear, dteType, memLst)
    End Function

    ''' <summary>
    ''' Get a list of unique fam_ids for the provided fam ids
    ''' </summary>
    Public Function GetFam(ByVal memLst() As Integer, ByVal serverTabId As Long) As Long()
        If svrTopEv Is Nothing Then svrTopEv = New ServerTopEvaluation
        Return svrTopEv.GetFam(serverTabId, memLst)
    End Function

    ''' <summary>
    ''' Gets the evaluation of the list and starts the chart building
    ''' </summary>
    Public Sub StartUserServerPerYear(ByVal famPrio() As Analyse.FamYear, ByVal serverTabId As Long)
        Dim eval As String = ""
        'load the eval from the server
        If svrTopEv Is Nothing Then svrTopEv = New ServerTopEvaluation
        If Not svrTopEv.GetUserServerEvaluationsPerYear(famPrio, eval) Or eval = "" Then
            Dim frm As New DialogBox : frm.ShowError("Server Error in Analyse") : Exit Sub
        End If
        _creator = New ChartCreator_Itf()
        ' The date type is always Priority here, whatever the FamYear entries were built from.
        _creator.CreateTopEval(eval, serverTabId, True, Analyse.AnalyseDate.Priority)

    End Sub

    Public Sub StartUserServer(ByVal fam() As Long, ByVal serverTabId As Long)
        Dim eval As String = ""
        'load the eval from the server
        If svrTopEv Is Nothing Then svrTopEv = New ServerTopEvaluation
        If Not svrTopEv.GetUserServerEvaluations(fam, eval) Or eval = "" Then
            Dim frm As New DialogBox : frm.ShowError("Server Error in Analyse") : Exit Sub
        End If
        _creator = New ChartCreator_Itf()
        _creator.CreateTopEval(eval, serverTabId, False, Analyse.AnalyseDate.Priority)

    End Sub

    ''' <summary>
    ''' Only relays the event; the arguments are passed on unchanged.
    ''' </summary>
    Private Sub evalSrch(ByVal eval As String, ByVal svrTabId As Long) Handles _creator.EvalSearch
        RaiseEvent evalSearch(eval, svrTabId)
    End Sub

    Private Sub evalPerYearSrch(ByVal eval As String, ByVal year As Int16, ByVal svrTabId As Long) Handles _creator.EvalPerYearSearch
        RaiseEvent evalPerYearSearch(eval, year, svrTabId)
    End Sub

End Class
