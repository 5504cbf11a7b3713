' Shared entry points that fetch evaluation data from the server. Each builds a request with
' Xml.Creator, runs it through ExecuteProcess and parses the reply with the matching Xml.Parser
' method, returning Nothing when the call fails.
Namespace AdvancedEvaluation
    Public Class Server
        ''' <summary>
        ''' Overview cache shared by all callers; it is filled by the first successful GetOverview
        ''' and nothing in this class resets it.
        ''' </summary>
        Private Shared _evaluationOverview As List(Of Models.Evaluation)

        Public Shared Function GetOverview() As List(Of Models.Evaluation)
            Dim result As String = ""

            ' A failed request leaves the cache as Nothing, so the next call tries again. Once it
            ' is filled, every later call returns the same list without contacting the server,
            ' even after CreateNewEvaluation.
            If Server._evaluationOverview Is Nothing Then
                If ExecuteProcess(ServerObject.Type.subServer, Xml.Creator.GetOverview(), result, 0, False, False) Then
                    Server._evaluationOverview = Xml.Parser.ParseGetOverview(result)
                End If
            End If

            Return Server._evaluationOverview
        End Function

        Public Shared Function CreateNewEvaluation(evaluationName As String) As Models.Evaluation
            Dim result As String = ""

            If ExecuteProcess(ServerObject.Type.subServer, Xml.Creator.NewEvaluationFormular(evaluationName), result, 0, False, False) Then
                Return Xml.Parser.ParseNewEvaluationXml(result)
            End If

            Return Nothing
        End Function

        Public Shared Function GetFieldTemplates() As SortedDictionary(Of Long, Models.FieldBase)
            Dim result As String = ""

            If ExecuteProcess(ServerObject.Type.subServer, Xml.Creator.GetFieldTemplates(), result, 0, False, False) Then
                Return Xml.Parser.ParseGetFieldTemplates(result)
            End If

            Return Nothing
        End Function

        Public Shared Function GetEvaluation(projectId As Long, taskId As Long, docId As Long) As Models.Evaluation
            Dim result As String = ""

            If ExecuteProcess(ServerObject.Type.subServer, Xml.Creator.GetEvaluation(projectId, taskId, docId), result, 0, False, False) Then
                Return Xml.Parser.ParseGetEvaluation(result)
            End If

            Return Nothing
        End Function
    End Class
End Namespace
