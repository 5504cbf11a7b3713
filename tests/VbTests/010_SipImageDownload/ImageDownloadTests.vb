Imports System.Collections.Concurrent
Imports System.Drawing
Imports SipImageDownload
Imports VelneZa

''' <summary>
''' Page and figure images of a patent through ImageDownload, from the image server that the network
''' options (UseNewImageServer, PatDownloadURL) name: the stand-in stubs/ImageServer.
''' </summary>
<Collection("SipServer")>
Public Class ImageDownloadTests
    Private ReadOnly pages As New BlockingCollection(Of Integer)
    Private ReadOnly available As New BlockingCollection(Of Boolean)

    Public Sub New(ByVal fixture As SipServerFixture)
        Assert.True(SimpleInterface.InitServer(""))
        Dim xml As Common.Data.XML.Manager = Nothing
        Assert.True(User.Login.Login("demo", "demo", Nothing, xml))
        ServerUserOptions.CreateOptions(User.Login.ActiveUser.Id, xml, "UserOptionList")
        ServerNetworkOptions.CreateOptions(User.Login.ActiveUser.Id, xml, "NetworkOptionList")
        ServerNetworkOptions.NetworkOptions.ValStr("PatDownloadURL") = "http://127.0.0.1:" & fixture.ImagePort & "/PatDownload"
        ServerNetworkOptions.NetworkOptions.Upload()
        SipImageDownload.ServerOptions.Reset()
    End Sub

    Private Function Start(ByVal cc As String, ByVal docNo As String, ByVal kd As String) As ImageDownload
        Dim dl As New ImageDownload(cc, docNo, kd)
        AddHandler dl.PageLoaded, Sub(page, img)
                                      Using bmp = Image.FromStream(New MemoryStream(img))
                                          If bmp.Width > 0 Then pages.Add(page)
                                      End Using
                                  End Sub
        AddHandler dl.DocumentAvailable, Sub(isAvailable) available.Add(isAvailable)
        Return dl
    End Function

    Private Function Take(ByVal col As BlockingCollection(Of Integer)) As Integer
        Dim page As Integer
        Assert.True(col.TryTake(page, 20000))
        Return page
    End Function

    <Fact>
    Public Sub FirstPageAndFiguresComeAsImages()
        Dim dl = Start("EP", "1120001", "A1")
        dl.StartDownloadFigures()
        Dim avail As Boolean
        Assert.True(available.TryTake(avail, 20000) AndAlso avail)
        Assert.Equal({9, 10, 11}, {Take(pages), Take(pages), Take(pages)})
        Assert.Equal(13, dl.ImageInfo.Count)

        dl.StartDownloadPage(1)
        Assert.Equal(1, Take(pages))
    End Sub

    ''' <summary>
    ''' A figure on the last page, which also holds the end of the description, stays a figure
    ''' page when the page layout is rebuilt into sections.
    ''' </summary>
    <Fact>
    Public Sub FigureOnTheDescriptionsLastPageIsKept()
        Dim info As New ImageInfo(5, {New Integer() {1, 1, PageType.Bib}, New Integer() {2, 5, PageType.Desc}, New Integer() {5, 5, PageType.Figure}})
        Assert.Equal(1, info.GetFigureCount)
        Assert.Equal(5, info.Figure)
        Assert.Equal(2, info.Desc)
    End Sub

    ''' <summary>
    ''' A layout whose sections leave a page out is rebuilt with each section where the server put it.
    ''' </summary>
    <Fact>
    Public Sub LayoutWithAPageBetweenItsSectionsIsRebuilt()
        Dim info As New ImageInfo(6, {New Integer() {1, 1, PageType.Bib}, New Integer() {3, 4, PageType.Desc}, New Integer() {6, 6, PageType.Figure}})
        Assert.Equal(3, info.Desc)
        Assert.Equal(6, info.Figure)
    End Sub

    ''' <summary>
    ''' A user whose settings do not turn the image server on gets it off, after one whose did.
    ''' </summary>
    <Fact>
    Public Sub NextUserWithoutTheImageServerDoesNotKeepThePreviousOne()
        SipImageDownload.ServerOptions.SetUserId(User.Login.ActiveUser.Id)
        Assert.True(SipImageDownload.ServerOptions.UseNewImageServer)
        ServerNetworkOptions.NetworkOptions.ValBool("UseNewImageServer") = False
        Try
            SipImageDownload.ServerOptions.SetUserId(User.Login.ActiveUser.Id + 1)
            Assert.False(SipImageDownload.ServerOptions.UseNewImageServer)
            Assert.Equal("", SipImageDownload.ServerOptions.PatDownloadURL)
        Finally
            ServerNetworkOptions.NetworkOptions.ValBool("UseNewImageServer") = True
            SipImageDownload.ServerOptions.SetUserId(User.Login.ActiveUser.Id)
        End Try
    End Sub

    <Fact>
    Public Sub UnknownDocumentIsNotAvailable()
        Start("XX", "1", "A").StartDownloadFigures()
        Dim avail As Boolean = True
        Assert.True(available.TryTake(avail, 20000))
        Assert.False(avail)
    End Sub

    ''' <summary>
    ''' With logging on as FormLogin sets it, the image server settings that a download reads are
    ''' written to the log file with the time since the start.
    ''' </summary>
    <Fact>
    Public Sub WithLoggingOnTheImageServerSettingsAreLogged()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Common.Diagnostics.Log.Active = True
        Common.Diagnostics.Log.LogDirectory = dir
        Try
            Start("XX", "1", "A").StartDownloadFigures()
            Assert.True(available.TryTake(Nothing, 20000))
            Assert.Matches("(?m)^\d\d:\d\d:\d\d\.\d{3} ImageServer: PatDownloadURL = http://127\.0\.0\.1:\d+/PatDownload", File.ReadAllText(Directory.GetFiles(dir).Single()))
        Finally
            Common.Diagnostics.Log.Active = False
            Directory.Delete(dir, True)
        End Try
    End Sub
End Class
