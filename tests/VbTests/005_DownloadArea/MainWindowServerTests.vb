Imports DownloadArea

''' <summary>
''' Main-window jobs through the class the window calls for them (FormMainOverView itself holds WPF
''' types and does not load on Mono). Server data: folder 100000011 "Solar mounting" holds members
''' 10, 21 and 22.
''' </summary>
<Collection("SipServer")>
Public Class MainWindowServerTests

    Public Sub New(ByVal server As SipServerFixture)
        Assert.True(VelneZa.SimpleInterface.InitServer(""))
        Assert.True(VelneZa.User.Login.Login("demo", "demo", Nothing, Nothing))
        VelneZa.ServerUserOptions.CreateOptions(VelneZa.User.Login.ActiveUser.Id)
    End Sub

    ''' <summary>LoadPublicSegmentPatents: the folder's patents as a new result table, whose rows the list then loads.</summary>
    <Fact>
    Public Sub LoadingAFolderGivesAResultTableOfItsPatents()
        Dim result = SearchArea.SearchResult.Parse(New ServerCommunicator().GetSvrTabFromSgt(100000011, False, False))

        Assert.True(result.ResultSetId > 0)
        Assert.Equal(3, result.MemCount)
        result.LoadMore(50)
        Assert.Equal({10, 21, 22}, result.MemberList.Values.Select(Function(m) m.MemId).OrderBy(Function(i) i))
    End Sub

    <Fact>
    Public Sub LoadingAFolderThatDoesNotExistThrowsTheServersMessage()
        Dim ex = Assert.ThrowsAny(Of Exception)(Sub() Call New ServerCommunicator().GetSvrTabFromSgt(999, False, False))
        Assert.Contains("999", ex.Message)
    End Sub

    ''' <summary>The Help menu's change log: the main window opens ChangeLog.txt beside the program.</summary>
    <Fact>
    Public Sub ChangeLogShipsBesideTheProgram()
        Assert.True(File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "bin", "ChangeLog.txt")))
    End Sub
End Class
