' Records a time and a user for a comment. The default constructor leaves tick 0 and a new
' User.Model.
Namespace Evaluation
    Public Class EditStamp
        Public Time As New DateTime(0)
        Public User As New User.Model
        Public Sub New()
        End Sub
        Public Sub New(ByVal inTime As DateTime, ByVal inUser As User.Model)
            Time = inTime
            User = inUser
        End Sub
    End Class
End Namespace
