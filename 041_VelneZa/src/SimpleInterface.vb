' Holds the shared connection state for the application server and the image server. InitServer
' reads config.ini through GetCfgHost, picks a TCP or WCF message client and sets up the proxy.
' Every request then goes through ExecuteProcess, which appends client context to the XML, sends
' it through that shared client, and handles proxy authentication and connection failure.
' SetFallbackPort and SetDefaultPort rebuild the client on another port. TestImageServer and
' GetImageServer build and cache a separate HTTP image client whose binding depends on whether a
' proxy was found.
Imports VelneZa.MessageCompClient
Imports INavOptions
Imports System.ServiceModel
Imports VelneZa.PatDownload

Public Class SimpleInterface

    Private Shared m_host As String
    Private Shared m_port As Int32
    Private Shared m_2nd_port As Int32

    Private Shared _imgSrv As PatentDownloadClient
    Private Shared _dbgCnt As Integer
    Private Shared m_Iurl As String
    Private Shared m_Iport As Integer
    Private Shared m_Isvc As String
    Private Shared m_FallBackURL As String

    ''' <summary>
    ''' InitServer calls this for the production and the TCP branch. TestImageServer builds its
    ''' addresses from these values.
    ''' </summary>
    Public Shared Sub InitImgServer()
        m_Iurl = InavConfigIni.Default.ImageServerURL
        m_Iport = InavConfigIni.Default.ImageServerPort
        m_Isvc = InavConfigIni.Default.ImageServiceName
        m_FallBackURL = InavConfigIni.Default.ImageServerFallbackURL
    End Sub

    ''' <summary>
    ''' Joins the three settings as url:port/service; for example, m_Iurl "A", m_Iport 81 and m_Isvc
    ''' "S" give "A:81/S". Before InitImgServer has run it yields ":0/".
    ''' </summary>
    Private Shared ReadOnly Property DefaultImageServer3_RemoteAddress As String
        Get
            Return String.Format("{0}:{1}/{2}", m_Iurl, m_Iport, m_Isvc)
        End Get
    End Property

    Private Shared _ImageServer2URL As String = "http://imageserver1.example"
    Private Shared _ImageService2 As String = "PatentDownload"
    Private Shared _PDFDownloadAspx = "PDF.aspx"
    Public Shared ReadOnly Property ImageServer2_RemoteAddress As String
        Get
            Return String.Format("{0}/{1}", _ImageServer2URL, _ImageService2)
        End Get
    End Property

    Private Shared _ImageServer_RemoteAddress As String

    Private Shared msgCmp As MessageCompClient.IMessageComp
    Public Shared m_bInitialServerRequest As Boolean

    ''' <summary>
    ''' Integers used as Booleans: any nonzero value selects the test server, and together with it
    ''' the second flag selects the TCP branch.
    ''' </summary>
    Private Shared _gotoTestServer As Integer = 0
    Private Shared _gotoLocalSrvDalrotia As Integer = 0

    ''' <summary>
    ''' Set by SetProxy whenever a proxy object exists, even when its test failed;
    ''' GetBasicHttpBinding reads it.
    ''' </summary>
    Private Shared _isProxyActive As Boolean = False

    Public Shared ReadOnly Property SipServerPort As Integer
        Get
            Return m_port
        End Get
    End Property

    Private Sub New()
    End Sub

    Public Shared _HostNamePort As String
    Public Shared ReadOnly Property SipServerHost As String
        Get
            Return m_host
        End Get
    End Property

    Public Shared m_bAuthenticated As Boolean
    ''' <summary>
    ''' Returns "" on failure, or the error text during the initial server request.
    ''' </summary>
    Public Shared Function GetServerResponse(ByVal procNo As ServerObject.Type, ByVal inXML As String) As String
        Dim rc As String = ""
        Dim retId As Long = 0
        ExecuteProcess(procNo, inXML, rc, retId)
        Return rc
    End Function

    ''' <summary>
    ''' Returns True only when the message client produced a response, and outResult and outRetId
    ''' are copied from it only then. Otherwise outResult is left as it was, or, during the initial
    ''' server request, receives the error text instead of a message box being shown.
    ''' </summary>
    Public Shared Function ExecuteProcess(ByVal procNo As ServerObject.Type, ByVal inXML As String, _
                     ByRef outResult As String, Optional ByRef outRetId As Integer = 0, _
                     Optional ByVal forceCall As Boolean = False, Optional ByVal firstReq As Boolean = False) As Boolean

        AppendINavInfo(inXML)

        Dim cResp As MessageCompClient.MessageCompResponse = Nothing


        Try
            cResp = msgCmp.ExecuteProcess(procNo, inXML)

        Catch ex As System.Exception
            ' A proxy authentication error ("407" in the message) opens the credentials dialog
            ' and, on OK, repeats the whole call. Cancelling leaves cResp Nothing and falls
            ' through to the failure path; other exceptions propagate.
            If (ex.Message.Contains("407")) Then
                Dim f = New FormCredentials
                If f.ShowDialog <> DialogResult.OK Then Exit Try
                m_bAuthenticated = True
                Return ExecuteProcess(procNo, inXML, outResult, outRetId, forceCall, firstReq)
            Else
                Throw ex
            End If
        End Try

        If (cResp Is Nothing) Then
            Dim errMsg As String = "Connection to server failed"
            If (m_bInitialServerRequest) Then
                outResult = errMsg
            Else
                MsgBox(errMsg, MsgBoxStyle.Information, Application.ProductName)
            End If
            Return False
        End If

        outResult = cResp.ReturnStr
        outRetId = cResp.ReturnId

        Return True
    End Function

    Public Shared Function GetLastRequestReturnState() As Integer
        Return msgCmp.RequestReturnState
    End Function

    ''' <summary>
    ''' inXml is reassigned only at the end, so invalid XML or any exception leaves it unchanged.
    ''' Project, task and process ids are added only when one is active.
    ''' </summary>
    Private Shared Sub AppendINavInfo(ByRef inXml As String)
        Try
            Dim parser As New Common.Data.XML.Manager(inXml)
            If parser.IsValid Then
                parser.AddTable("INavInfo")
                parser.AddNew()
                parser.ValStr("version") = ClientVersion.Version
                parser.ValNum("startMode") = User.Login.StartMode
                If Projects.ProjectManager.ActiveProject IsNot Nothing Then
                    parser.ValNum("prjId") = Projects.ProjectManager.ActiveProject.Id
                End If
                If Tasks.TaskManager.ActiveTask IsNot Nothing Then
                    parser.ValNum("taskId") = Tasks.TaskManager.ActiveTask.Id
                End If
                If Processes.ProcessManager.ActiveProcess IsNot Nothing Then
                    parser.ValNum("procId") = Processes.ProcessManager.ActiveProcess.Id
                End If
                inXml = parser.Source
            End If

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Uses the configured proxy, or the system proxy when none is configured; having no proxy at
    ''' all counts as success. A failed test with a 407 error asks for credentials and succeeds on
    ''' OK without setting a global proxy, while any other error shows the message and returns
    ''' False.
    ''' </summary>
    Private Shared Function SetProxy(ByRef AuthErrorMsg As String) As Boolean
        Dim activeProxy As MessageCompClient.CustomProxyCfg = MessageCompClient.CustomProxyCfg.Default.GetCfg()

        Dim webProxy As Net.IWebProxy = Nothing
        If activeProxy.IsUndefined Then
            webProxy = MessageCompClient.CustomProxyCfg.Default.GetSystemWebProxy()
        Else
            webProxy = activeProxy.GetProxy()
        End If

        Dim success As Boolean = False
        If webProxy IsNot Nothing Then
            If MessageCompClient.CustomProxyCfg.Default.TestProxy(webProxy, AuthErrorMsg) Then
                MessageCompClient.CustomProxyCfg.Default.SetGlobalProxy(webProxy)
                success = True
            ElseIf AuthErrorMsg.Contains("407") Then
                Dim f = New FormCredentials
                If f.ShowDialog() = DialogResult.OK Then
                    AuthErrorMsg = ""
                    success = True
                End If
            Else
                MsgBox(AuthErrorMsg, MsgBoxStyle.Critical)
            End If
            _isProxyActive = True
        Else
            success = True
        End If
        Return success
    End Function


    ''' <summary>
    ''' The return value is the proxy result. Only the TCP branch skips proxy setup and returns True
    ''' directly; the TCP and the production branch load the image server settings.
    ''' </summary>
    Public Shared Function InitServer(ByRef AuthErrorMsg As String) As Boolean
        ' GetCfgHost must run first, because both branch flags and m_host/m_port come from it. For
        ' example, GotoTestServer 1 with the second flag 0 gives a WCF client with its third
        ' argument False, proxy setup, and no image server settings.
        GetCfgHost()
        If _gotoTestServer Then
            If _gotoLocalSrvDalrotia Then
                Dim msgc As New TcpMessageComp(m_host, m_port, 0, -1, -1)
                _HostNamePort = String.Format("{0},{1}", msgc.IP, msgc.Port)
                msgCmp = msgc
                InitImgServer()
                Return True
            Else
                Dim msgc As New WcfMsgCompSymetric(m_host, m_port, False, InavUserIni.Instance.TimeOut)
                _HostNamePort = String.Format("{0},{1}", msgc.HostName, msgc.Port)
                msgCmp = msgc
                m_bAuthenticated = SetProxy(AuthErrorMsg)
            End If
        Else
            msgCmp = New WcfMsgCompSymetric(m_host, m_port, True, InavUserIni.Instance.TimeOut)
            _HostNamePort = String.Format("{0},{1}", m_host, m_port)
            m_bAuthenticated = SetProxy(AuthErrorMsg)
            InitImgServer()
        End If
        Return m_bAuthenticated
    End Function

    ''' <summary>
    ''' Depends on m_2nd_port having been read by GetCfgHost. Only the message client is replaced,
    ''' the proxy setup is not repeated, and SipServerPort then reports the fallback port.
    ''' </summary>
    Public Shared Sub SetFallbackPort()
        m_port = m_2nd_port
        msgCmp = NewMsgComp()
    End Sub

    Public Shared Sub SetDefaultPort()
        m_port = InavConfigIni.Default.SipServerPort
        msgCmp = NewMsgComp()
    End Sub

    ''' <summary>
    ''' A client on m_port in the transport that InitServer chose from config.ini.
    ''' </summary>
    Private Shared Function NewMsgComp() As MessageCompClient.IMessageComp
        ' The third WCF argument is True exactly when _gotoTestServer is 0, which matches the
        ' branches in InitServer.
        If _gotoTestServer AndAlso _gotoLocalSrvDalrotia Then Return New TcpMessageComp(m_host, m_port, 0, -1, -1)
        Return New WcfMsgCompSymetric(m_host, m_port, _gotoTestServer = 0, InavUserIni.Instance.TimeOut)
    End Function

    Public Shared Sub GetCfgHost()
        InavConfigIni.Default.CheckFormat()
        m_host = InavConfigIni.Default.SipServerHost

        m_port = InavConfigIni.Default.SipServerPort
        m_2nd_port = InavConfigIni.Default.Sip2ndServerPort
        _gotoTestServer = CInt(InavConfigIni.Default.GotoTestServer()) : _gotoLocalSrvDalrotia = CInt(InavConfigIni.Default.GotoLocalServerObjDalrotia())

    End Sub

    ''' <summary>
    ''' Tries the default address, then m_FallBackURL, with one fixed image id, clearing _imgSrv
    ''' before each attempt because GetImageServer builds a client only when it is Nothing. When
    ''' both fail, the default address is restored with no cached client, so the next GetImageServer
    ''' call builds one for it.
    ''' </summary>
    Public Shared Function TestImageServer() As Boolean
        ' Usamos un ID de imagen conocido para probar la conexión al patent
        Dim TestImageId As Int32 = 79852369
        Try
            _ImageServer_RemoteAddress = DefaultImageServer3_RemoteAddress
            _imgSrv = Nothing
            _imgSrv = GetImageServer()
            _imgSrv.GetFirstPages(New Int32() {TestImageId})
            Return True
        Catch ex As Exception
            Try
                _ImageServer_RemoteAddress = m_FallBackURL
                _imgSrv = Nothing
                _imgSrv = GetImageServer()
                _imgSrv.GetFirstPages(New Int32() {TestImageId})
                Return True
            Catch ex2 As Exception
                _ImageServer_RemoteAddress = DefaultImageServer3_RemoteAddress
                _imgSrv = Nothing
                MsgBox("Connection to Image Server failed", MsgBoxStyle.Critical)
                Return False
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Builds the client for the current _ImageServer_RemoteAddress and caches it; a changed
    ''' address takes effect only after _imgSrv is set to Nothing.
    ''' </summary>
    Public Shared Function GetImageServer() As PatentDownloadClient
        If _imgSrv Is Nothing Then
            Dim bind As BasicHttpBinding = GetBasicHttpBinding()
            Dim endp As New EndpointAddress(_ImageServer_RemoteAddress)
            _imgSrv = New PatentDownloadClient(bind, endp)
            _dbgCnt += 1
            Dim y = _dbgCnt
        End If
        Return _imgSrv
    End Function

    Public Shared Function PDFDownload_HttpRequest(cc As String, docNo As String, kd As String) As String
        ' The arguments are inserted verbatim; for example, cc "XX", docNo "1" and kd "A1" end in
        ' "PDF.aspx?cc=XX&docno=1&kd=A1".
        Return String.Format("{0}/{1}?cc={2}&docno={3}&kd={4}", _ImageServer2URL, _PDFDownloadAspx, cc, docNo, kd)
    End Function

    Private Shared Function GetBasicHttpBinding() As BasicHttpBinding
        Dim bind As New BasicHttpBinding
        bind.Security.Transport.ClientCredentialType = HttpClientCredentialType.None
        bind.Security.Mode = BasicHttpSecurityMode.None
        ' Without a proxy the reply is streamed with a 64-bit size limit; behind a proxy it is
        ' buffered and capped at Int32.MaxValue bytes.
        If Not _isProxyActive Then
            bind.TransferMode = TransferMode.Streamed
            bind.MaxReceivedMessageSize = Int64.MaxValue
            bind.ReaderQuotas.MaxArrayLength = Int32.MaxValue
        Else
            bind.MaxReceivedMessageSize = Int32.MaxValue
            bind.ReaderQuotas.MaxArrayLength = Int32.MaxValue
            bind.ReaderQuotas.MaxStringContentLength = Int32.MaxValue
        End If
        ' Opening and receiving never time out; only sending is limited, to TimeOut minutes from
        ' the user ini.
        bind.OpenTimeout = TimeSpan.MaxValue
        bind.ReceiveTimeout = TimeSpan.MaxValue
        bind.SendTimeout = TimeSpan.FromMinutes(InavUserIni.Instance.TimeOut)

        Return bind
    End Function

    ''' <summary>
    ''' Returns the client's own IP adress from the server's viewpoint (External).
    ''' </summary>
    ''' <param name="IPAdress">returns found IP Address</param>
    ''' <returns>True if operation was successful</returns>
    ''' <remarks></remarks>
    Public Shared Function GetClientIpAddress(ByRef IPAdress As String) As Boolean
        Try
            Dim rc As String = ""
            Dim retId As Integer = 0
            ' Sends an empty request and ignores the Boolean result; a reply without a ClientIP
            ' table or one that fails to parse ends in the catch below.
            ExecuteProcess(ServerObject.Type.GetClientIP, "", rc, retId)
            Dim parser As New Common.Data.XML.Manager(rc)
            parser.SetTable("ClientIP")
            IPAdress = parser.ActTab().InnerText

            Return True

        Catch ex As Exception
            IPAdress = ""
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Nothing until InitServer or a port switch has created a client.
    ''' </summary>
    Public Shared Function GetMessageCompObject() As MessageCompClient.IMessageComp
        Return msgCmp
    End Function

    Public Shared Function GetMsgComForTesting() As MessageCompClient.IMessageComp
        Return Nothing
    End Function

End Class
