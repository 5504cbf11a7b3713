''' <summary>
''' One evaluation row of the sheet: the document number, comment and status text as read, and the
''' ids found for them on the server (0 while not found).
''' </summary>
Public Class EvaluationComment
    Public docNo As String = ""
    Public cmtTxt As String = ""
    Public statTxt As String = ""
    Public statId As Long
    Public memId As Long
    Public docId As Long
End Class
