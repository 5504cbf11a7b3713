' Runs a comparison of result sets written as text. The text is parsed into a tree of result
' searches, each leaf gets its server table id, and a history entry is added. The search then
' runs, its result is loaded, and the entry receives the result counts. Parse errors are reported,
' shown and rethrown; other errors are only reported and shown.
Imports VelneZa
Imports Common.Diagnostics

Public Class ResultSetCompare


    Public Shared Sub Compare(ByVal cmpText As String)
        Try
            MeGlob.Glob1.FormOverView.ShowWaitMessage()

            Dim p As New SearchArea.SearchHistoryCompareBoxParser(cmpText)
            Dim sb = p.Parse()

            ' The ids must be set before ExecuteSearch, because the parsed leaves carry only
            ' result names.
            SetServerTabIds(sb)
            'History eintrag erzugen
            Dim ety = SearchHistory.instance.AddMultipleResultCompare(cmpText)
            Dim sr = (New SearchArea.SearchProcessor()).ExecuteSearch(sb)
            MeGlob.Glob1.Search.ReadSearchResult(sr, True, True, True)
            ety.FromSearchResult(sr.ResultSetId, sr.DocCount, sr.MemCount, sr.FamCount)
            SearchHistory.Instance.UpdateEty(ety)
        Catch pex As SearchArea.SearchHistoryCompareBoxParser.ParseException
            ErrorReporting.ReportError(pex)
            MsgBox(pex.Message)
            Throw pex
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Operator nodes recurse into both operands, and any other node is handled as a ResultSearch.
    ''' Public results take their id from the shared result set. Others take the RstId of the
    ''' history entry with that name, and keep their id when no entry matches.
    ''' </summary>
    Private Shared Sub SetServerTabIds(ByVal s As SearchArea.SearchBase)
        Dim op = TryCast(s, SearchArea.SearchOperator)

        If Not op Is Nothing Then
            SetServerTabIds(op.Search1)
            SetServerTabIds(op.Search2)
        Else
            Dim rs = TryCast(s, SearchArea.ResultSearch)
            Dim resName = rs.ResultName
            If rs.IsPublicResult() Then
                rs.ServerTabId = ResultSet.ResulSet.Instance.GetServerTabId(resName)
            Else
                Dim ety = SearchHistory.Instance.GetEntryFromName(resName)
                If Not ety Is Nothing Then
                    rs.ServerTabId = ety.RstId
                End If
            End If
        End If
    End Sub
End Class
