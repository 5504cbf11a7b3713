Imports System.Windows.Forms
Imports KeyWords
Imports VelneZa

''' <summary>
''' Word statistics of texts (KeyWords_Itf as the patent view calls it) and the word list of the
''' clever search from a patent's texts on the stand-in server.
''' </summary>
<Collection("SipServer")>
Public Class KeyWordsTests
    Public Sub New(ByVal fixture As SipServerFixture)
    End Sub

    <Fact>
    Public Sub DialogShowsTheWordsOfTheTextWithTheirCounts()
        KeyWords_Itf.SetText("Solar rail", "The rail holds the solar modules.", "1. A rail with clamps.", "")
        KeyWords_Itf.ShowDialog()
        Try
            Dim grid = KeyWords_Itf.dlg.Controls.OfType(Of DataGridView)().Single()
            Dim first = grid.Rows(0).Cells
            Assert.Equal({"rail", 3, 37.5, 1, 1, 1, 0}, first.Cast(Of DataGridViewCell)().Select(Function(c) c.Value))
            Assert.Equal({"rail", "solar", "clamps", "holds", "modules"}, grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(0).Value))
        Finally
            KeyWords_Itf.dlg.Dispose()
        End Try
    End Sub

    ''' <summary>Stop words, case and numbers are counted only when asked for.</summary>
    <Fact>
    Public Sub ProfileOptionsDecideWhatCounts()
        Dim tpc As New TextProfileCreator
        tpc.ProcessText("EN", "The Rail and the rail, 2 rails", 0)
        Assert.Equal({"rail", "rails"}, tpc.GetTextprofile(True, False, False).GetTop(-1).Select(Function(w) w.Word))
        Assert.Equal({"rail", "the", "2", "and", "rails"}, tpc.GetTextprofile(False, False, True).GetTop(-1).Select(Function(w) w.Word))
        Assert.Equal({"Rail", "rail", "rails"}, tpc.GetTextprofile(True, True, False).GetTop(-1).Select(Function(w) w.Word))
    End Sub

    <Fact>
    Public Sub WordListOfAPatentComesFromItsServerTexts()
        Assert.True(SimpleInterface.InitServer(""))
        Assert.True(User.Login.Login("demo", "demo", Nothing, Nothing))
        Dim loader As New DocDataDownload.FullTextLoader({103}, "EN")
        Assert.True(loader.Download())
        Dim words = KeyWords_Itf.GetWordLst({103}, loader)
        Assert.Equal("rail", words(0).Word)
        Assert.Equal(5, words(0).WordCount)
    End Sub
End Class
