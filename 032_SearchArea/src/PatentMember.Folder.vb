''' <summary>
''' The member's folder assignment (last change and who made it, shown in the result list's
''' folder columns) and the constructors the result list uses for its placeholder rows.
''' </summary>
Partial Public Class PatentMember
    Public SgtLmod As Date
    Public SgtLmodUsr As New VelneZa.User.Model

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal inMemId As Long, ByVal inDocId As Long, ByVal inCc As String, ByVal inDocNo As String, ByVal inKD As String)
        MyBase.New(inMemId, inDocId, inCc, inDocNo, inKD)
    End Sub
End Class
