Imports System.Reflection
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports VelneZa
Imports VelneZa.MessageCompClient

Public Class MessageCompTests

    <Fact>
    Public Sub CompressionKeepsTheTextAndItsByteCount()
        ' The umlaut takes 2 UTF-8 bytes and the euro sign takes 3, so the byte count differs from
        ' the character count. The check passes only if the length prefix counts bytes.
        Dim original As String = "<RN><t>Prüfung €</t></RN>"
        Dim packed As String = Compression.Compress(original)
        ' The Base64 result decodes to bytes whose first four hold the original's UTF-8 byte
        ' length as an Int32, read by BitConverter at offset 0.
        Assert.Equal(Text.Encoding.UTF8.GetByteCount(original), BitConverter.ToInt32(Convert.FromBase64String(packed), 0))
        Assert.Equal(original, Compression.Decompress(packed))
    End Sub

    ''' <summary>
    ''' TCP transport: a return id that arrives in two pieces is read whole, and the connection is
    ''' closed once the reply is read.
    ''' </summary>
    <Fact>
    Public Sub TcpReadsAReturnIdInPiecesAndClosesTheConnection()
        ' Port 0 lets the system pick a free port, which LocalEndpoint reports once Start has run.
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Dim server = Threading.Tasks.Task.Run(
            Function()
                Using c As Net.Sockets.TcpClient = listener.AcceptTcpClient()
                    Dim s As Net.Sockets.NetworkStream = c.GetStream()
                    Dim request As New List(Of Byte)
                    ' Reads byte by byte until there are at least 18 bytes, an even count and two
                    ' zero bytes at the end. Requiring an even count means a zero pair split
                    ' across two 2-byte units is not taken as the end.
                    While request.Count < 18 OrElse request.Count Mod 2 = 1 OrElse request(request.Count - 1) <> 0 OrElse request(request.Count - 2) <> 0
                        request.Add(CByte(s.ReadByte()))
                    End While
                    ' The return id 7 goes out as a 4-byte Int32 in two writes 300 ms apart. The
                    ' client's first read can then get only two bytes, and it must keep reading to
                    ' arrive at 7.
                    s.Write(BitConverter.GetBytes(7), 0, 2)
                    Threading.Thread.Sleep(300)
                    s.Write(BitConverter.GetBytes(7), 2, 2)
                    ' The reply body is UTF-16 text. After it, the server shuts down its sending
                    ' side, so the client sees the end of the data.
                    Dim reply As Byte() = Text.Encoding.Unicode.GetBytes("<RN/>")
                    s.Write(reply, 0, reply.Length)
                    c.Client.Shutdown(Net.Sockets.SocketShutdown.Send)
                    ' The server then waits up to 3 s for one more byte. Read returns 0 when the
                    ' client has closed its side, while a timeout throws, so server.Result = 0
                    ' proves the close.
                    s.ReadTimeout = 3000
                    Return s.Read(New Byte(0) {}, 0, 1)
                End Using
            End Function)
        Try
            Dim port As Integer = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
            ' ExecuteProcess gives ReturnId from the 4-byte prefix and ReturnStr from the UTF-16
            ' text after it.
            Dim r As MessageCompResponse = New TcpMessageComp("127.0.0.1", port, 0).ExecuteProcess(ServerObject.Type.SBOUserOptions, "<x/>")
            Assert.Equal(7L, r.ReturnId)
            Assert.Equal("<RN/>", r.ReturnStr)
            Assert.Equal(0, server.Result)
        Finally
            ' Stopping in Finally frees the port even when an assertion fails.
            listener.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' The portable bit does not count; a licence without it is not higher than its level.
    ''' </summary>
    <Fact>
    Public Sub LicenceLevelsCompareWithoutThePortableBit()
        ' Standard is not higher than Professional, and a licence of value 0 has no persistent
        ' history.
        Dim standard As New User.License(User.License.LicenseType.Standard)
        Assert.False(standard.IsHigher(User.License.LicenseType.Professional))
        Assert.False(New User.License(0).PersistentHistory)
        ' With the Portable bit set, the licence still compares as Standard, so it is higher than
        ' Low, yet SessionsAllowed is False for it.
        Dim portable As New User.License(User.License.LicenseType.Standard Or User.License.LicenseType.Portable)
        Assert.True(portable.IsHigher(User.License.LicenseType.Low))
        Assert.False(portable.SessionsAllowed)
    End Sub

    ''' <summary>
    ''' WCF transport against a fake server: the login's key and reply come back PGP-encrypted to the
    ''' client's key, later requests are AES-encrypted with that key, and an expired session is
    ''' handled by the session handler and the request sent again.
    ''' </summary>
    <Fact>
    Public Sub WcfLoginDecryptsTheReplyAndARequestIsRetriedAfterTheSessionExpired()
        ' XDG_CONFIG_HOME is pointed at a fresh temp folder, so anything the client writes under
        ' its config home goes there. Finally restores the old value and deletes the folder.
        Dim appData As String = Path.Combine(Path.GetTempPath(), "velneza_" & Guid.NewGuid().ToString("N"))
        Dim before As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", appData)
        Dim handler As New CountingHandler
        Try
            ' No real connection is made. Reflection puts the FakeServer's transparent proxy into
            ' the private m_proxyObj field, so every contract call lands in FakeServer.Invoke.
            Dim comp As New WcfMsgCompSymetric("127.0.0.1", 1, False, 1)
            Dim server As New FakeServer(comp)
            Dim field As FieldInfo = GetType(WcfMsgCompSymetric).GetField("m_proxyObj", BindingFlags.NonPublic Or BindingFlags.Instance)
            field.SetValue(comp, server.GetTransparentProxy())
            ' SessionExpiredHandler is shared, so Finally resets it to Nothing; otherwise later
            ' tests would run with the counting handler.
            SessionExpiredException.SessionExpiredHandler = handler

            ' The fake server encrypts the reply and the session key to the client's public key
            ' and returns session id "S1", which GetSymmetricSessionString then reports.
            Dim login As MessageCompResponse = comp.ExecuteProcess(ServerObject.Type.SBOPortableLogin, "<login/>")
            Assert.Equal("<RN><result/></RN>", login.ReturnStr)
            Assert.Equal("S1", comp.GetSymmetricSessionString())

            ' The first request is answered with -10. The handler runs once and returns True, and
            ' the request is sent again. The fake server decrypts that second attempt with
            ' "sessionkey", so LastRequest equals the original text.
            Dim reply As MessageCompResponse = comp.ExecuteProcess(ServerObject.Type.SBOUserOptions, "<options/>")
            Assert.Equal(1, handler.Calls)
            Assert.Equal("<options/>", server.LastRequest)
            Assert.Equal("<RN><ok/></RN>", reply.ReturnStr)
        Finally
            SessionExpiredException.SessionExpiredHandler = Nothing
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", before)
            If Directory.Exists(appData) Then Directory.Delete(appData, True)
        End Try
    End Sub

    Private Class CountingHandler
        Implements SessionExpiredException.ISessionExpiredHandler
        Public Calls As Integer
        ''' <summary>
        ''' Counts each call and returns True, which lets the request be sent again.
        ''' </summary>
        Public Function HandleSessionExpired() As Boolean Implements SessionExpiredException.ISessionExpiredHandler.HandleSessionExpired
            Calls += 1
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Answers the WCF contract: login with a session key and reply encrypted to the client's
    ''' public key; the first request with "session expired" (-10), the next one with its reply.
    ''' </summary>
    Private Class FakeServer
        Inherits RealProxy
        ''' <summary>
        ''' The client under test. Its private m_sess field holds the client's public key, which the
        ''' login answer is encrypted to.
        ''' </summary>
        Private ReadOnly comp As WcfMsgCompSymetric
        ''' <summary>
        ''' Counts SymmSyncEncRequest calls; only the first is answered with -10.
        ''' </summary>
        Private requests As Integer
        Public LastRequest As String

        Public Sub New(ByVal client As WcfMsgCompSymetric)
            ' The contract interface is private, so it is looked up by name. GetTransparentProxy
            ' then returns an object that passes as that interface.
            MyBase.New(GetType(WcfMsgCompSymetric).Assembly.GetType("VelneZa.WcfProxy.Itf"))
            comp = client
        End Sub

        Public Overrides Function Invoke(ByVal msg As IMessage) As IMessage
            Dim m = DirectCast(msg, IMethodCallMessage)
            ' Writing into args and handing them back as out-arguments of the ReturnMessage is how
            ' the client receives values through its ByRef parameters.
            Dim args As Object() = m.Args
            ' The return value is 1 unless the expired-session case sets -10. Any other method
            ' name gets 1 and unchanged args.
            Dim result As Integer = 1
            Select Case m.MethodName
                Case "SymmSyncEncLogin"
                    Dim sess As Object = GetType(WcfMsgCompSymetric).GetField("m_sess", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(comp)
                    Dim clientKey As String = CStr(sess.GetType().GetField("PublicKeyClient").GetValue(sess))
                    ' Login argument slots 2, 6 and 7 take the reply, the session id and the
                    ' session key. Each text is compressed before it is encrypted, the reverse of
                    ' how the client reads it.
                    args(2) = comp.EncryptByKey(Compression.Compress("<RN><result/></RN>"), clientKey)
                    args(6) = "S1"
                    args(7) = comp.EncryptByKey(Compression.Compress("sessionkey"), clientKey)
                Case "SymmSyncEncRequest"
                    requests += 1
                    ' Argument 5 must carry the session id handed out at login.
                    Assert.Equal("S1", args(5))
                    If requests = 1 Then
                        result = -10
                    Else
                        ' The request arrives in argument 1, compressed and then AES-encrypted
                        ' with the session key. The reply goes back in the same ByRef slot.
                        LastRequest = Compression.Decompress(WcfMsgCompSymetric.AES_Decrypt(CStr(args(1)), "sessionkey"))
                        args(1) = WcfMsgCompSymetric.AES_Encrypt(Compression.Compress("<RN><ok/></RN>"), "sessionkey")
                    End If
            End Select
            ' args.Length is passed as the out-argument count, so every slot, changed or not, is
            ' returned to the caller.
            Return New ReturnMessage(result, args, args.Length, m.LogicalCallContext, m)
        End Function
    End Class
End Class
