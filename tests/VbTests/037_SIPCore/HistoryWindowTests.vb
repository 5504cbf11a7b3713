Imports System.Windows.Forms
Imports VelneZa
Imports SIP.Core.History

''' <summary>
''' The search history window's context menu and double click, through the commands of the view
''' model that 005's SearchHistory hands the window, against the stand-in server (process 114).
''' </summary>
<Collection("SipServer")>
Public Class HistoryWindowTests
    ''' <summary>Logs in and loads the history and the user options from the login reply, as the program's start does.</summary>
    Public Sub New(ByVal fixture As SipServerFixture)
        Assert.True(SimpleInterface.InitServer(""))
        Dim x As Common.Data.XML.Manager = Nothing
        Assert.True(User.Login.Login("demo", "demo", Nothing, x))
        VelneZa.History.Manager.InitOnLogin(x)
        ServerUserOptions.CreateOptions(User.Login.ActiveUser.Id, x, "UserOptionList")
    End Sub

    ''' <summary>The entries of the user's working session as the server holds them.</summary>
    Private Shared Function ServerEntries() As Dictionary(Of Long, VelneZa.History.Entry.Base)
        Dim x As New Common.Data.XML.Manager(SimpleInterface.GetServerResponse(ServerObject.Type.SearchHistory, VelneZa.History.XML.Creator.GetSessionList()))
        Dim sessions = VelneZa.History.XML.Parser.ParseSession(x)
        VelneZa.History.XML.Parser.ParseEntries(sessions, x)
        Return sessions.Values.Single(Function(s) s.IsTemp).Entries
    End Function

    <Fact>
    Public Sub EntryOfAReopenedSessionIsRenamedOpenedShownAndDeleted()
        VelneZa.History.Manager.AddEntry("<search/>", "Solar rails", VelneZa.History.Entry.EntryType.Search).Update()
        ' The session is saved and reopened as the window's session commands do after their dialog.
        VelneZa.History.Manager.SetActiveSession(VelneZa.History.Manager.SaveSessionAs(0, "Rails " & Guid.NewGuid().ToString()))
        Dim vm As New HistoryWindowViewModel()
        ' The list is filled on a thread of its own, through this thread's message loop if it has one.
        Dim until = DateTime.Now.AddSeconds(10)
        While Not vm.HistoryList.Any(Function(e) e.Text = "Solar rails") AndAlso DateTime.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Dim ety = vm.HistoryList.Single(Function(e) e.Text = "Solar rails")
        Dim id = ety.Id

        ' Rename asks for the name in an input box, which a timer answers.
        Dim answered As Boolean = False
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                Dim box As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible)
                If box Is Nothing OrElse answered Then Return
                answered = True
                box.Controls.OfType(Of TextBox).Single().Text = "Rails only"
                box.AcceptButton.PerformClick()
            End Sub
        timer.Start()
        vm.RenameEntryCommand.Execute(ety)
        timer.Dispose()
        Assert.True(answered)
        Assert.Equal("Rails only", ety.Text)
        Assert.Equal("Rails only", ServerEntries()(id).Text)

        ' Open fetches the entry's search from the server and hands the entry on to have it reopened.
        Dim opened As HistoryEntryViewModel = Nothing
        AddHandler vm.OpenEntrySelected, Sub(e) opened = e
        vm.OpenEntryCommand.Execute(ety)
        Assert.Same(ety, opened)
        Assert.Equal("<search/>", opened.Cond)

        ' A double click shows the selected entry's result.
        Dim shown As HistoryEntryViewModel = Nothing
        AddHandler vm.ShowResultSelected, Sub(e) shown = e
        vm.SelectedEntry = ety
        vm.DoubleClickCommand.Execute(Nothing)
        Assert.Same(ety, shown)

        vm.DeleteCommand.Execute(ety)
        Assert.DoesNotContain(ety, vm.HistoryList)
        Assert.False(ServerEntries().ContainsKey(id))
    End Sub
End Class
