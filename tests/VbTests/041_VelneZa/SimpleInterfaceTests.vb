Imports VelneZa
Imports VelneZa.MessageCompClient

''' <summary>
''' The server client against the running stand-in server (transport from config.ini, TCP framing,
''' login).
''' </summary>
<Collection("SipServer")>
Public Class SimpleInterfaceTests
    Private ReadOnly fx As SipServerFixture

    Public Sub New(ByVal fixture As SipServerFixture)
        fx = fixture
    End Sub

    ''' <summary>
    ''' A config.ini in an older format is rewritten; the transport keys survive and select TCP.
    ''' </summary>
    <Fact>
    Public Sub InitServerTakesTheTcpTransportFromConfigIni()
        fx.WriteConfig(1)
        Assert.True(VelneZa.SimpleInterface.InitServer(""))
        Dim tcp = Assert.IsType(Of TcpMessageComp)(VelneZa.SimpleInterface.GetMessageCompObject())
        Assert.Equal(fx.Port, tcp.Port)
        Dim ini As String = File.ReadAllText(fx.ConfigPath)
        Assert.Contains("Version=2", ini)
        Assert.Contains("gototestserver=1", ini)
        Assert.Contains("gotolocalsvrobjhatl=1", ini)
    End Sub

    <Fact>
    Public Sub LoginFillsTheActiveUserOrReturnsTheServersError()
        Assert.True(VelneZa.SimpleInterface.InitServer(""))
        Dim err As String = Nothing
        Dim xml As Common.Data.XML.Manager = Nothing

        Assert.False(VelneZa.User.Login.Login("demo", "wrong", err, xml))
        Assert.Equal("Invalid user name or password", err)

        Assert.True(VelneZa.User.Login.Login("demo", "demo", err, xml))
        Assert.Equal(1, VelneZa.User.Login.ActiveUser.Id)
        Assert.Equal("Demo network", VelneZa.User.Login.ActiveUser.Network.Name)
        Assert.True(xml.SetTable("UserOptionList"))
    End Sub

    ''' <summary>
    ''' Requests after the login carry the user and network ids of its reply in their header.
    ''' </summary>
    <Fact>
    Public Sub TcpRequestsCarryTheIdsOfTheLoginReply()
        Dim tcp As New TcpMessageComp("127.0.0.1", fx.Port, 0)
        Dim options As String = "<SipRoot SipVersion=""1""><info TabVersion=""1""><Row><action>16</action><allOptions>1</allOptions></Row></info></SipRoot>"
        Dim before As MessageCompResponse = tcp.ExecuteProcess(ServerObject.Type.SBOUserOptions, options)
        Assert.Equal(-6L, before.ReturnId)
        Assert.Equal("You have to login first!", before.ReturnStr)

        Dim login As MessageCompResponse = tcp.ExecuteProcess(ServerObject.Type.SBOPortableLogin, VelneZa.User.XML.Creator.Login("colleague", "colleague"))
        Assert.Equal(0L, login.ReturnId)
        Assert.Equal(2, tcp.UserId)

        Dim after As MessageCompResponse = tcp.ExecuteProcess(ServerObject.Type.SBOUserOptions, options)
        Assert.Equal(0L, after.ReturnId)
        Assert.StartsWith("<RN", after.ReturnStr)
    End Sub
End Class
