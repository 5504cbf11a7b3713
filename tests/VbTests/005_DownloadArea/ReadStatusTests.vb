Imports DownloadArea
Imports VelneZa

''' <summary>
''' Mark read / not relevant: the status cell goes to Glob1.SetNewReadStatus, whose SetMemStat hands
''' the status to its ServerMemStat and uploads it with UploadAsync. Glob1 holds WPF types and does not
''' load on Mono, so the test does the same with a ServerMemStat of its own. A fresh load of folder
''' 100000011's result table shows what the server stored; its member 22 starts unread.
''' </summary>
<Collection("SipServer")>
Public Class ReadStatusTests

    Public Sub New(ByVal server As SipServerFixture)
        Assert.True(SimpleInterface.InitServer(""))
        Assert.True(User.Login.Login("demo", "demo", Nothing, Nothing))
        ServerUserOptions.CreateOptions(User.Login.ActiveUser.Id)
    End Sub

    <Fact>
    Public Sub MarkingReadThenNotRelevantIsStoredOnTheServer()
        Dim memStat As New ServerMemStat()
        Dim done As New Threading.AutoResetEvent(False)
        AddHandler memStat.UploadDone, Sub() done.Set()
        For Each stat In {SipPatentMember.ReadStatus.Read, SipPatentMember.ReadStatus.NotRelevant}
            memStat.SetMemStat(22, stat)
            memStat.UploadAsync()
            Assert.True(done.WaitOne(10000))
            Dim result = SearchArea.SearchResult.Parse(New ServerCommunicator().GetSvrTabFromSgt(100000011, False, False))
            result.LoadMore(50)
            Assert.Equal(stat, result.MemberList(22).ReadStat)
        Next
    End Sub
End Class
