Imports VelneZa

''' <summary>
''' The options window's view model holds WPF types (CollectionViewSource) and can't load under
''' Mono. This takes the non-WPF path its Save and its constructor use for the server settings: the
''' user options of the server (process 132, 041 ServerUserOptions); user.ini is 017's own test.
''' </summary>
<Collection("SipServer")>
Public Class OptionsViewModelTests
    Public Sub New(ByVal fixture As SipServerFixture)
        Assert.True(VelneZa.SimpleInterface.InitServer(""))
        Assert.True(VelneZa.User.Login.Login("demo", "demo", Nothing, Nothing))
        ServerUserOptions.CreateOptions(VelneZa.User.Login.ActiveUser.Id)
    End Sub

    <Fact>
    Public Sub ServerSettingsSavedAsTheOptionsDoAreReadBack()
        ' What OptionsViewModel.Save writes when the server settings changed.
        Dim opt As ServerUserOptions = ServerUserOptions.UserOptions
        opt.DownloadNetworkDistributedData = True
        opt.InternServerAdr = "intern.local"
        opt.InternServerServices = "81,58,134"
        opt.InternServerOption = 2
        opt.ValClob("fullTextOrder") = "<SipRoot SipVersion=""1""><fullTextOrder><Row><language>DE</language><isMt>0</isMt></Row></fullTextOrder></SipRoot>"
        opt.Upload()

        ' What the view model reads when the window opens again.
        ServerUserOptions.CreateOptions(VelneZa.User.Login.ActiveUser.Id)
        opt = ServerUserOptions.UserOptions
        Assert.True(opt.DownloadNetworkDistributedData)
        Assert.Equal(2, opt.InternServerOption)
        Assert.Equal("intern.local", opt.InternServerAdr)
        Assert.Equal("81,58,134", opt.GetValStr("InternServerServices", "", True))
        Dim order As New Common.Data.XML.Manager(opt.ValStr("fulltextorder"))
        Assert.True(order.SetTable("fullTextOrder") AndAlso order.Next())
        Assert.Equal("DE", order.ValStr("language"))
        opt.DownloadNetworkDistributedData = False
        opt.Upload()
    End Sub
End Class
