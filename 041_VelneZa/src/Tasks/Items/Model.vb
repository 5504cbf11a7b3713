' Data holder for one task item of a document: task and document ids, creation and last-change
' stamps, a status with its comment, and attached comments. Stat and Comments start as new
' objects, so they are only Nothing if a caller assigns Nothing to them.
Imports VelneZa.Evaluation
Imports VelneZa.Tasks.Items

Namespace Tasks.Items
Public Class Model

    Public Class Comment
        Public Property Cmt As String
        Public Property Task As String
        Public Property User As String

        Public Sub New(inCmt As String, inTask As String, inUser As String)
            Cmt = inCmt
            Task = inTask
            User = inUser
        End Sub
    End Class

    Public Property TaskId As Long
    Public Property DocId As Integer
    Public Property CreateStamp As EditStamp
    Public Property LModStamp As EditStamp
    Public Property Stat As New TaskStat
    Public Property StatCmt As String
    Public Property Comments As New List(Of Comment)

End Class
End Namespace
