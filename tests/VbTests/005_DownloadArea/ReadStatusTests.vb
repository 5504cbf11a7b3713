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

    ''' <summary>
    ''' The result list's right-click menu, as the main window opens it over its list: its five items
    ''' carry their texts, and "mark as read" gets past the menu's filter of the copy items with the
    ''' read status, to MeGlob.Glob1.SetMemStat (which stores it as the test above does). Glob1 does
    ''' not load on Mono, so the click is seen arriving there by that failure.
    ''' </summary>
    <Fact>
    Public Sub ResultListMenuShowsItsTextsAndMarkAsReadHandsOnTheReadStatus()
        LngSelect.LocalisationDb.Load(Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "bin", "Lng.db")))
        Using host As New Windows.Forms.Form, list As New SipResultList, menu As New SipResultListContextMenu
            host.Controls.Add(list)
            host.Show()
            For Each key As Integer In {0, 8, 24}
                menu.AddReadStatImage(key, New Drawing.Bitmap(13, 13))
            Next
            menu.Show(list, New Drawing.Point(5, 5), Nothing)

            Dim items = menu.Items.OfType(Of Windows.Forms.ToolStripMenuItem).ToList()
            Dim texts = {2014, 2013, 2400, 705, 7180}.Select(Function(id) LngSelect.LocalisationDb.GetLng(id)).ToList()
            Assert.Equal(texts, items.Select(Function(i) i.Text))
            Assert.Equal(5, texts.Where(Function(t) t <> "").Distinct().Count())

            Dim read As Object = items(1)
            Assert.Equal(SipPatentMember.ReadStatus.read, read.DocStat)
            Dim ex As Exception = Record.Exception(Sub() items(1).PerformClick())
            Assert.Contains("SipResultListContextMenu", ex?.StackTrace)
            menu.Close()
        End Using
    End Sub
End Class
