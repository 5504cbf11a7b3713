Imports System.Drawing
Imports VelneZa

''' <summary>
''' The image server client that config.ini's [ImageServer] points at (stand-in stubs/ImageServer),
''' after the connection test that the program runs after its login.
''' </summary>
<Collection("SipServer")>
Public Class ImageServerTests
    Public Sub New(ByVal fixture As SipServerFixture)
        Assert.True(SimpleInterface.InitServer(""))
        Assert.True(SimpleInterface.TestImageServer())
    End Sub

    <Fact>
    Public Sub FirstPagesAndFiguresComeAsImages()
        Dim first = SimpleInterface.GetImageServer().GetFirstPages({100, 202, 999})
        Assert.Equal({100, 202}, first.Pages.Select(Function(p) p.DocId))
        Assert.All(first.Pages, Sub(p) Assert.Equal(1, p.PageNo))
        Using img = Image.FromStream(New MemoryStream(first.Pages(0).ImageData))
            Assert.True(img.Width > 0)
        End Using

        Dim figures = SimpleInterface.GetImageServer().GetFigures(101)
        Assert.Equal({9, 10, 11}, figures.Pages.Select(Function(p) p.PageNo))
    End Sub
End Class
