''' <summary>
''' Documents by their evaluation (SBEvaluation): marked not relevant, by evaluation status (0 to
''' evaluate, 16 completed) and by rated attributes.
''' </summary>
Public Class EvaluationSearch
    Inherits SearchBase

    Public NotRelevant As Boolean
    ''' <summary>Status values, e.g. "0,16".</summary>
    Public Status As String = ""
    ''' <summary>The attributes with a rating or comment (TypeEval: Id, Val e.g. "0,3", Cmt).</summary>
    Public Items As New List(Of TypeEval)

    ''' <summary>
    ''' One ev column: notrel, evstat and evlst, the attributes as id:ratings:comment separated by
    ''' semicolons (ratings separated by commas).
    ''' </summary>
    Public Overrides Sub GetInavXML(searchXml As InavXMLCreator)
        Dim lst As New List(Of String)
        For Each ev As TypeEval In Items
            lst.Add(ev.Id & ":" & ev.Val & ":" & ev.Cmt)
        Next
        searchXml.AddBrk("ev")
        searchXml.AddCol("ev", 0, 8)
        searchXml.AddColAttribute("notrel", NotRelevant)
        searchXml.AddColAttribute("evstat", Status)
        searchXml.AddColAttribute("evlst", String.Join(";", lst))
        searchXml.AddColAttribute("wholefam", FullFamily)
    End Sub

    Public Overrides ReadOnly Property SearchName As String
        Get
            Return "EvaluationSearch"
        End Get
    End Property
End Class
