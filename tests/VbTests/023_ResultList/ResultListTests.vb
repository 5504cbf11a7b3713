Imports System.Windows.Forms
Imports VelneZa.ResultSet

''' <summary>
''' Saved result lists through 041's ResulSet, the copy of 023's client that the program uses.
''' Result tables 1 (members 10, 11, 21, 22) and 2 (11, 12, 31) of the server's data are the demo
''' user's search results.
''' </summary>
<Collection("SipServer")>
Public Class ResultListTests

    Public Sub New(ByVal fixture As SipServerFixture)
        Assert.True(VelneZa.SimpleInterface.InitServer(""))
        LogIn("demo")
    End Sub

    Private Shared Sub LogIn(ByVal name As String)
        Assert.True(VelneZa.User.Login.Login(name, name, Nothing, Nothing))
    End Sub

    Private Shared Function Listed(ByVal key As Long) As IxsaLix.Types.TypeResult
        ResulSet.Instance.Init()
        Return If(ResulSet.Instance.ResultSets.ContainsKey(key), ResulSet.Instance.ResultSets(key), Nothing)
    End Function

    ''' <summary>Runs action and answers Yes to the question it asks.</summary>
    Friend Shared Sub AnswerYes(ByVal action As Action)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Visible).ToList()
                                       f.DialogResult = DialogResult.Yes
                                   Next
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
        End Try
    End Sub

    Private Shared Function Save(ByVal name As String, ByVal svrTabId As Long) As Integer
        Dim key As Integer
        ResulSet.Instance.Init()
        Assert.True(ResulSet.Instance.AddNew(name, svrTabId, 4, key, False, VelneZa.User.Login.ActiveUser))
        Return key
    End Function

    <Fact>
    Public Sub ResultListIsSavedAppendedRenamedListedAndRemoved()
        Dim key As Integer = Save("Rails", 1)
        Assert.Equal(4L, Listed(key).count)

        Assert.True(ResulSet.Instance.Append(key, 2, 3, VelneZa.User.Login.ActiveUser.Id))
        Assert.Equal(6L, ResulSet.Instance.ResultSets(key).count)
        Assert.True(ResulSet.Instance.Rename("Rails and clamps", key))

        Dim list As IxsaLix.Types.TypeResult = Listed(key)
        Assert.Equal("Rails and clamps", list.Name)
        Assert.Equal(6L, list.count)
        Assert.Equal(0L, list.pms)
        Assert.Equal("demo", list.owner)

        Dim removed As Boolean
        AnswerYes(Sub() removed = ResulSet.Instance.Remove(key))
        Assert.True(removed)
        Assert.Null(Listed(key))
    End Sub

    ''' <summary>
    ''' A search result is appended (as 005's SearchManager.SaveSearchResultSet does) to a list saved in
    ''' an earlier session, which is on the server but not in this session's cache.
    ''' </summary>
    <Fact>
    Public Sub ResultIsAppendedToAListSavedInAnEarlierSession()
        Dim key As Long = 1, count As Long = 4
        Assert.True(Server.Save(key, 0, VelneZa.User.Login.ActiveUser.Id, "Earlier rails", count, ""))
        Assert.True(ResulSet.Instance.Append(key, 2, 3, VelneZa.User.Login.ActiveUser.Id))
        Assert.Equal(6L, Listed(key).count)
        AnswerYes(Sub() ResulSet.Instance.Remove(key))
    End Sub

    ''' <summary>
    ''' A list the owner publishes to a colleague (rstpub as 032's FormPublishResultSet sends it)
    ''' is in the colleague's lists with his right; removing it there only drops it from them.
    ''' </summary>
    <Fact>
    Public Sub PublishedListIsListedForTheColleague()
        Dim key As Integer = Save("Shared rails", 1)
        Dim x As New Common.Data.XML.Manager
        x.AddTable("rstpub")
        x.AddNew()
        x.ValNum("rstid") = key
        x.ValNum("usrid") = 2
        x.ValNum("prm") = 1
        Dim retId As Integer = -1
        Assert.True(VelneZa.SimpleInterface.ExecuteProcess(VelneZa.ServerObject.Type.SBORstPublish, x.Source, "", retId))
        Assert.Equal(0, retId)

        LogIn("colleague")
        Dim list As IxsaLix.Types.TypeResult = Listed(key)
        Assert.Equal(1L, list.pms)
        Assert.Equal("demo", list.owner)
        AnswerYes(Sub() ResulSet.Instance.Remove(key))
        Assert.Null(Listed(key))

        LogIn("demo")
        Assert.NotNull(Listed(key))
    End Sub
End Class
