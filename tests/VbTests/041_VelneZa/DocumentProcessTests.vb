Imports VelneZa
Imports VelneZa.DocDataDownload

''' <summary>
''' Document data, translation and word list against the stand-in server (processes 128, 130, 115).
''' </summary>
<Collection("SipServer")>
Public Class DocumentProcessTests
    ''' <summary>
    ''' Runs before each test of the class: it initialises the server client from config.ini with an
    ''' empty argument and logs in as demo. The downloads below need that active user, so a failing
    ''' login fails every test here.
    ''' </summary>
    Public Sub New(ByVal fixture As SipServerFixture)
        Assert.True(SimpleInterface.InitServer(""))
        Assert.True(User.Login.Login("demo", "demo", Nothing, Nothing))
    End Sub

    ''' <summary>
    ''' Values is keyed by the DownloadParameter flag. CType throws if a text field such as title,
    ''' abstract or claims is stored as anything other than FullTextValue.
    ''' </summary>
    Private Shared Function Text(ByVal d As Document, ByVal p As DownloadParameter) As FullTextValue
        Return CType(d.Values(p), FullTextValue)
    End Function

    <Fact>
    Public Sub DownloadFillsTitleAbstractAndClaimsOfTwoPatents()
        ' The flags are combined with Or, so one Document asks for three fields at once. A field
        ' outside the mask, such as Description, gets no entry, as the last assertion checks.
        Dim flags = DownloadParameter.Title Or DownloadParameter.Abstract Or DownloadParameter.Claims
        Dim dd = {New Document(101, flags), New Document(103, flags)}
        Assert.True(DataDownloader.Download(dd, "EN", False))

        Assert.Equal("Mounting rail for solar modules on pitched roofs", Text(dd(0), DownloadParameter.Title).Text)
        Assert.StartsWith("A mounting rail for solar modules on pitched roofs", Text(dd(0), DownloadParameter.Abstract).Text)
        Assert.StartsWith("1. A solar module mounting rail", Text(dd(1), DownloadParameter.Claims).Text)
        Assert.Equal("EN", Text(dd(1), DownloadParameter.Abstract).Lg)
        Assert.False(dd(1).Values.ContainsKey(DownloadParameter.Description))
    End Sub

    ''' <summary>
    ''' A text comes in the language asked for where there is one (with its machine-translation
    ''' flag); a document without the text gets its family member's, named in Org*.
    ''' </summary>
    <Fact>
    Public Sub TextsComeInTheAskedLanguageOrFromTheFamily()
        Dim dd = {New Document(100, DownloadParameter.Abstract), New Document(102, DownloadParameter.Abstract)}
        ' Document 102 has no German abstract of its own, so its text comes from a family member,
        ' named by OrgCC and OrgDocNO as DE 10001234.
        Assert.True(DataDownloader.Download(dd, "DE", False))
        Assert.StartsWith("Eine Montageschiene", Text(dd(0), DownloadParameter.Abstract).Text)
        Assert.Equal("DE", Text(dd(1), DownloadParameter.Abstract).OrgCC)
        Assert.Equal("10001234", Text(dd(1), DownloadParameter.Abstract).OrgDocNO)

        ' The same Document objects are downloaded again in EN, and the IsMt check below reads the
        ' abstract this second call left in Values.
        Assert.True(DataDownloader.Download(dd, "EN", False))
        Assert.True(Text(dd(0), DownloadParameter.Abstract).IsMt)
    End Sub

    <Fact>
    Public Sub TranslationGivesStoredTextsOrTheReasonWhyNot()
        Dim srv As New ServerDocTranslation(User.Login.ActiveUser)
        ' The last argument is the document's number written as country, number and kind. The two
        ' calls differ in document, in the second flag and in that number.
        Dim t = srv.GetTranslation(100, "EN", True, True, True, False, False, "DE 10001234 A1")
        Assert.True(t.Status)
        Assert.True(t.IsAbstractMt)
        Assert.StartsWith("A mounting rail holds", t.Abstract)

        ' Document 202 has no EN abstract, so Status is False and ErrMsg carries the reason
        ' instead of a text.
        t = srv.GetTranslation(202, "EN", True, False, True, False, False, "FR 2700000 A1")
        Assert.False(t.Status)
        Assert.Contains("Abstract not available in EN", t.ErrMsg)
    End Sub

    <Fact>
    Public Sub WordListHasTheWordsThatMatchWithTheirCounts()
        Dim total As Long
        ' total is filled through ByRef with the number of matching words, 2 here. The words come
        ' back in lower case for the pattern "Clamp*", and each carries its own count: 9 for
        ' "clamps".
        Dim words = New WordList(1).GetWordListFromSvr("Clamp*", total)
        Assert.Equal(2, total)
        Assert.Equal({"clamp", "clamps"}, words.Select(Function(w) w.Word))
        Assert.Equal(9L, words(1).Count)
    End Sub
End Class
