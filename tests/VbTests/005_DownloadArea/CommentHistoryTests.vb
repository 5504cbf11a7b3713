''' <summary>
''' A document comment written in the comment window of the patent view (FormAllCommentHistory,
''' "new comment" then "save": SetRow) and the history it then reloads, through the 041 calls the
''' window makes. The window and CommentHistoryDataDownload can't load on Mono: both carry
''' Evaluation.Status.Model, which holds a WPF BitmapImage. Server data: EP 1120001 A1 is document
''' 101 of member 11; status 2 is "Checked"; user demo is Dana Demo.
''' </summary>
<Collection("SipServer")>
Public Class CommentHistoryTests

    Public Sub New(ByVal server As SipServerFixture)
        Assert.True(VelneZa.SimpleInterface.InitServer(""))
        Assert.True(VelneZa.User.Login.Login("demo", "demo", Nothing, Nothing))
    End Sub

    <Fact>
    Public Sub ACommentAddedToADocumentComesBackInItsHistoryWithTextStatusAndAuthor()
        Dim added As VelneZa.DocumentComment = VelneZa.ServerDocComment.AddComment(101, 11, 2, "rail fits pitched roofs")
        Assert.True(added.CmtId > 0)

        Dim cmt As VelneZa.DocumentComment = VelneZa.ServerDocComment.GetCommentList(101, 11)(added.CmtId)

        Assert.Equal({"rail fits pitched roofs", "2", "EP 1120001 A1", "Dana Demo"},
                     {cmt.Comment, cmt.StatId.ToString(), cmt.CC & " " & cmt.DocNo & " " & cmt.KD, cmt.LModUsr.PreName & " " & cmt.LModUsr.SurName})
        Assert.Equal(VelneZa.User.Login.ActiveUser.Id, cmt.CrUsr.Id)
    End Sub

    ''' <summary>
    ''' The window's change (SetRow with addNew False) and its remove column (CellMouseClick) make
    ''' these 041 calls; the window can't load here (see above). Statuses 1 and 2 have Pms 3, above
    ''' the 2 the window asks for before it changes or removes a comment.
    ''' </summary>
    <Fact>
    Public Sub ACommentChangedAndThenRemovedInTheHistoryShowsEachChange()
        Dim id As Long = VelneZa.ServerDocComment.AddComment(101, 11, 2, "hook too short").CmtId

        Assert.True(VelneZa.ServerDocComment.ModifyComment(id, 1, "hook fits after all"))
        Dim cmt As VelneZa.DocumentComment = VelneZa.ServerDocComment.GetCommentList(101, 11)(id)
        Assert.Equal({"hook fits after all", "1"}, {cmt.Comment, cmt.StatId.ToString()})

        Assert.True(VelneZa.ServerDocComment.RemoveComment(id))
        Assert.False(VelneZa.ServerDocComment.GetCommentList(101, 11).ContainsKey(id))
    End Sub

    ''' <summary>
    ''' The family comment's history window (the history button of FormAllCommentHistory) lists
    ''' each version of the comment of the member's family, also when the server answers before
    ''' the dialog shows: here its owner is slow to be disabled for it. Member 11 is of family 1.
    ''' </summary>
    <Fact>
    Public Sub TheFamilyCommentHistoryWindowListsEachVersionOfTheComment()
        Dim cmts As New VelneZa.ServerFamCmtList
        cmts.SetFamMemId(11, 1)
        For Each text As String In {"rail for pitched roofs", "rail for flat roofs"}
            cmts.Add(11, text)
            cmts.Upload()
        Next
        Dim listed As String() = Nothing
        Using owner As New System.Windows.Forms.Form, frm As New DownloadArea.FormCorpAbstrCmtHistory, close As New System.Windows.Forms.Timer With {.Interval = 500}
            AddHandler close.Tick, Sub()
                                       close.Stop()
                                       listed = CType(frm.Controls.Find("lstCmt", True).Single(), System.Windows.Forms.DataGridView).Rows.Cast(Of System.Windows.Forms.DataGridViewRow)().Select(Function(r) CStr(r.Cells(2).Value)).ToArray()
                                       frm.Close()
                                   End Sub
            AddHandler owner.EnabledChanged, Sub()
                                                 If Not owner.Enabled Then
                                                     System.Threading.Thread.Sleep(1000)
                                                     close.Start()
                                                 End If
                                             End Sub
            owner.Show()
            frm.Show(11, 1, VelneZa.User.Login.ActiveUser, owner)
        End Using
        Assert.Contains("rail for pitched roofs", listed)
        Assert.Contains("rail for flat roofs", listed)
    End Sub
End Class
