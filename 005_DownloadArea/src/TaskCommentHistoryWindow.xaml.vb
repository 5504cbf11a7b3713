Partial Public Class TaskCommentHistoryWindow

End Class
