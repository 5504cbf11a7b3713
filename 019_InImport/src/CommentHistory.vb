Namespace CommentHistory
    ''' <summary>
    ''' The status picture of the comment lists, as 005's FormAllCommentHistory.GetStatImage draws it
    ''' (019 is built before 005 and cannot reference it): the status icon, else a 16x16 square in
    ''' the status colour. The caller owns the image.
    ''' </summary>
    Public Class frmCmt
        Public Shared Function GetStatImage(ByVal s As VelneZa.DocCmtStatus) As Image
            If s.IconOK Then Return CType(s.Icon.Clone, Image)
            Dim bmp As New Bitmap(16, 16)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(s.Color)
            End Using
            Return bmp
        End Function
    End Class
End Namespace
