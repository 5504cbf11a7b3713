Imports System.Reflection
Imports System.Threading
Imports DownloadArea
Imports VelneZa.DocDataDownload

''' <summary>
''' The document data of the patent view from the stand-in server, loaded as its ViewHandler loads
''' it (DataDownload; the window itself holds WPF types and does not load on Mono).
''' Server data: DE 10001234 A1 is document 100 (member 10), EP 1120001 A1 document 101 (member 11),
''' both of family 1; the window of big figures loads its figures from the image server.
''' </summary>
<Collection("SipServer")>
Public Class PatentViewDataTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so every test gets its own server
    ''' connection and login as demo before it runs.
    ''' </summary>
    Public Sub New(ByVal server As SipServerFixture)
        Assert.True(VelneZa.SimpleInterface.InitServer(""))
        Assert.True(VelneZa.User.Login.Login("demo", "demo", Nothing, Nothing))
    End Sub

    <Fact>
    Public Sub CompleteDownloadOfTheViewGivesBiblioTextsAndFamilyThenReportsReady()
        Dim dl As New DataDownload
        ' DataDownload hands its results back through events, so the handlers only store them in
        ' locals and the test waits on done, which CompleteDownloadReady sets.
        Dim done As New ManualResetEventSlim
        Dim claims As FullTextValue = Nothing, title As FullTextValue = Nothing
        Dim family As Dictionary(Of Long, VelneZa.SipPatentMember) = Nothing
        Dim biblio As BiblioValue = Nothing
        AddHandler dl.FullTextReady, Sub(t, a, c, d, updateRtf)
                                         title = t
                                         claims = c
                                         ' A complete download delivers the texts as a full load;
                                         ' the next test asks for the partial update instead.
                                         Assert.False(updateRtf)
                                     End Sub
        AddHandler dl.FamilyReady, Sub(f, updateRtf) family = f
        AddHandler dl.BiblioReady, Sub(b) biblio = b
        AddHandler dl.CompleteDownloadReady, Sub() done.Set()

        ' Document 101 with its member 11, an empty language string and False as the last flag.
        dl.DownloadComplete(101, 11, "", False)

        ' Wait returns False after 20 seconds if CompleteDownloadReady never fires, so a stalled
        ' download fails the test instead of hanging it.
        Assert.True(done.Wait(20000))
        Assert.StartsWith("1. Mounting rail for solar modules on a pitched roof", claims.Text)
        Assert.NotNull(biblio)
        ' Contains lets the family hold more documents than these four without failing the test.
        Assert.All({100L, 101L, 102L, 103L}, Sub(id) Assert.Contains(id, family.Keys))
    End Sub

    <Fact>
    Public Sub TextsInAnotherLanguageComeAsPartialUpdateWithTheLanguagesOfTheDocument()
        Dim dl As New DataDownload
        Dim done As New ManualResetEventSlim
        Dim title As FullTextValue = Nothing, updates As Boolean = False
        Dim languages As Dictionary(Of TextType, List(Of String)) = Nothing, asked As String = ""
        AddHandler dl.FullTextReady, Sub(t, a, c, d, updateRtf)
                                         title = t
                                         updates = updateRtf
                                     End Sub
        ' Only this event sets done, so the asserts on title and updates rely on FullTextReady
        ' having been raised before FullTextLGReady.
        AddHandler dl.FullTextLGReady, Sub(lg, requestedLng)
                                           languages = lg
                                           asked = requestedLng
                                           done.Set()
                                       End Sub

        ' True as the last argument is what makes updateRtf True in FullTextReady.
        dl.DownloadFullText(100, 10, "DE", True)

        Assert.True(done.Wait(20000))
        ' ChrW(252) is ü, kept out of the string literal so the source file's encoding doesn't
        ' matter.
        Assert.Equal("Montageschiene f" & ChrW(252) & "r Solarmodule", title.Text)
        Assert.True(updates)
        Assert.Equal("DE", asked)
        ' The codes are upper-cased first, so a server answer of "en" passes too.
        Assert.Contains("EN", languages(TextType.Title).Select(Function(l) l.ToUpper()))
    End Sub

    ''' <summary>
    ''' The translate button of the patent view: its window lists the user's translation languages
    ''' (option G_Trans_Lng, listed by position as the view's InitLngLst does), OK takes the first with
    ''' the abstract, and the view's Translation gets the server's machine translation of document 100.
    ''' </summary>
    <Fact>
    Public Sub TranslationWindowOpensWithTheUsersLanguagesAndBringsTheServersTranslation()
        ' The options must be loaded before G_Trans_Lng can be read.
        VelneZa.ServerUserOptions.CreateOptions(VelneZa.User.Login.ActiveUser.Id)
        Dim languages As New Dictionary(Of Long, String)
        For Each lng As String In VelneZa.ServerUserOptions.UserOptions.ValStr("G_Trans_Lng").Split(","c)
            ' The keys are positions: "EN, DE" gives 0 for EN and 1 for DE.
            languages.Add(languages.Count, lng.Trim())
        Next
        Using frm As New FormTranslation(languages)
            Using ok As New Windows.Forms.Timer With {.Interval = 100}
                ' ShowDialog runs its own message loop and this timer ticks on it, so OK is
                ' clicked while the dialog is modal. Stop comes first so the click happens once.
                AddHandler ok.Tick, Sub()
                                        ok.Stop()
                                        Dim btnOk As Windows.Forms.Control = frm.Controls.Find("btnOk", True).Single()
                                        ' OnClick is protected, so it is reached through
                                        ' reflection.
                                        GetType(Windows.Forms.Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(btnOk, {New Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, 0, 0, 0)})
                                    End Sub
                ok.Start()
                Assert.Equal(Windows.Forms.DialogResult.OK, frm.ShowDialog())
            End Using
            ' ShowDialog hides the form without disposing it, so its values can still be read
            ' until the Using ends.
            Assert.Equal("EN", frm.GetTranslationLanguage())
            Dim check = Function(name As String) CType(frm.Controls.Find(name, True).Single(), Windows.Forms.CheckBox).Checked

            Dim translation As New Translation
            Dim done As New ManualResetEventSlim
            Dim result As VelneZa.DocumentTranslation = Nothing
            AddHandler translation.GotTranslation, Sub(docTrans, getTitle, getAbst, getClm, getDsc)
                                                       result = docTrans
                                                       done.Set()
                                                   End Sub
            ' The checkbox values are read as OK left them, so the download asks for the same text
            ' parts the dialog chose.
            translation.StartDownloadTranslation(100, frm.GetTranslationLanguage(), check("chkTitle"), check("chkAbst"), check("chkClaim"), check("chkDsc"), "DE 10001234 A1")

            Assert.True(done.Wait(20000))
            ' On a failed translation the assertion shows the server's ErrMsg.
            Assert.True(result.Status, result.ErrMsg)
            Assert.Equal("A mounting rail holds solar modules on a roof. The rail has a groove for clamps.", result.Abstract)
            Assert.True(result.IsAbstractMt)
        End Using
    End Sub

    <Fact>
    Public Sub BigFigureWindowShowsAllFiguresOfTheDocument()
        ' A missing image server fails here rather than showing up later as an empty figure list.
        Assert.True(VelneZa.SimpleInterface.TestImageServer())
        Using frm As New FormBigFigure
            frm.CreateControl()
            ' Reading Handle gives the form a native window before LoadImages runs, as showing it
            ' would, without displaying it.
            Dim handle = frm.Handle

            frm.LoadImages(100)

            Assert.True(frm.MultipageImage.Images.Count > 0)
            ' Equal counts mean every figure the document has was loaded and none is still
            ' pending.
            Assert.Equal(frm.MultipageImage.Images.Count, frm.MultipageImage.TotalImageCount)
            ' It opens on the first figure it loaded.
            Assert.Equal(0, frm.MultipageImage.ActImagePosition)
        End Using
    End Sub
End Class
