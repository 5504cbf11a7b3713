' Holds proxy settings for outgoing web traffic, loads and saves them through InavConfigIni, and
' builds an IWebProxy from them. A caller fills the properties or calls GetCfg, checks them with
' Validate or TestProxy, then passes them to SetGlobalProxy. SetGlobalProxy installs the result of
' GetProxy as WebRequest.DefaultWebProxy for later requests. When the settings are incomplete,
' GetProxy falls back to the system proxy.
Imports System.IO
Imports System.Net
Imports System.ServiceModel
Imports Common
Imports INavOptions

Namespace MessageCompClient
    Public Class CustomProxyCfg
        Public Property ProxyAddress As String
        Public Property ProxyPort As Integer
        Public Property ProxyUserName As String
        Public Property ProxyPassword As String
        Public Property UseProxy As Boolean

        Private Shared _myInstance As CustomProxyCfg

        ''' <summary>
        ''' Creates the shared instance on the first call and returns that same object afterwards;
        ''' its properties stay empty until GetCfg or a caller fills them.
        ''' </summary>
        Public Shared Function [Default]() As CustomProxyCfg
            If _myInstance Is Nothing Then
                _myInstance = New CustomProxyCfg()
            End If
            Return _myInstance
        End Function

        ''' <summary>
        ''' True when the explicit proxy cannot be used: UseProxy is off, the address is empty, or
        ''' the port is outside 1 to 65535. For example, UseProxy True with an address and port 0
        ''' gives True, so GetProxy uses the system proxy.
        ''' </summary>
        Public Function IsUndefined() As Boolean
            Return (Not UseProxy OrElse String.IsNullOrEmpty(ProxyAddress) OrElse ProxyPort < 1 OrElse ProxyPort > 65535)
        End Function

        ''' <summary>
        ''' Returns the URI the given proxy would route a fixed probe address through.
        ''' </summary>
        Public Function GetProxyUri(ByVal Proxy As IWebProxy) As Uri
            Return Proxy.GetProxy(New Uri("http://www.proxycheck.example"))
        End Function

        Public Function GetSystemWebProxy() As IWebProxy
            Dim CurrentProxy As IWebProxy = WebRequest.GetSystemWebProxy()
            Dim proxyProt As String = "http://"
            Dim testURL As String = "www.proxycheck.example"
            Dim Url As String = proxyProt & testURL
            ' A system proxy that does not apply to the probe returns the probe URI unchanged, so
            ' a host equal to testURL means no proxy and Nothing is returned.
            If CurrentProxy.GetProxy(New System.Uri(Url)).Host <> testURL Then
                Return CurrentProxy
            Else
                Return Nothing
            End If
        End Function

        Public Function GetProxy() As IWebProxy
            Dim Proxy As IWebProxy
            If (Me.IsUndefined()) Then
                Proxy = WebRequest.GetSystemWebProxy()
            Else
                Proxy = New WebProxy(Me.ProxyAddress, Me.ProxyPort)
            End If

            ' Credentials go on whichever proxy was chosen; without a user name, the current
            ' Windows network credentials are sent.
            If (String.IsNullOrEmpty(Me.ProxyUserName)) Then
                Proxy.Credentials = CredentialCache.DefaultNetworkCredentials
            Else
                Proxy.Credentials = New NetworkCredential(Me.ProxyUserName, Me.ProxyPassword)
            End If

            Return Proxy
        End Function

        Public Sub SetGlobalProxy(ByVal proxy As CustomProxyCfg)
            ' With Expect100Continue off, requests send their body at once instead of first
            ' waiting for a 100 Continue reply.
            ServicePointManager.Expect100Continue = False
            WebRequest.DefaultWebProxy = proxy.GetProxy()
        End Sub

        Public Sub SetGlobalProxy(ByVal proxy As IWebProxy)
            ServicePointManager.Expect100Continue = False
            WebRequest.DefaultWebProxy = proxy
        End Sub

        ''' <summary>
        ''' Downloads a fixed text file through the proxy and discards it; True means the request
        ''' got through. On failure it returns False. errMsg then holds a 407 notice if the message
        ''' contains 407, or else the exception and inner exception messages.
        ''' </summary>
        Public Function TestProxy(ByVal proxy As IWebProxy, ByRef errMsg As String) As Boolean
            Dim client As WebClient = New WebClient()
            client.Proxy = proxy

            Dim statusline = "http://www.downloads.example/download/inav/downMsg.txt"

            Try
                Using stream As Stream = client.OpenRead(statusline)
                    Dim reader As New StreamReader(stream)
                    reader.ReadToEnd()
                End Using
            Catch ex As Exception
                If ex.Message.Contains("407") Then
                    errMsg = "Proxy Authentication Required (407)"
                Else
                    errMsg = ex.Message
                    If Not IsNothing(ex.InnerException) Then
                        errMsg = errMsg & vbNewLine & ex.InnerException.Message
                    End If
                End If
                Return False
            End Try

            Return True
        End Function

        Public Shared Function Validate(ByVal proxyoptions As CustomProxyCfg, ByVal bValidateCredentials As Boolean, ByRef errMsg As String) As Boolean
            Return proxyoptions.Validate(bValidateCredentials, errMsg)
        End Function

        ''' <summary>
        ''' Checks the address, then the port, then both credentials if asked, and stops at the
        ''' first failure with its text in errMsg. errMsg is left untouched on True, and UseProxy is
        ''' not checked.
        ''' </summary>
        Public Function Validate(ByVal bValidateCredentials As Boolean, ByRef errMsg As String) As Boolean
            Dim validation As Boolean = True

            If String.IsNullOrEmpty(Me.ProxyAddress) Then
                errMsg = "Please enter a valid IP or address."
                Return False
            End If
            If Me.ProxyPort < 1 Or Me.ProxyPort > 65535 Then
                errMsg = "Please enter a valid port number from 1 to 65535."
                Return False
            End If
            If (bValidateCredentials) Then
                If ((String.IsNullOrEmpty(Me.ProxyUserName)) OrElse (String.IsNullOrEmpty(Me.ProxyPassword))) Then
                    errMsg = "Please enter a username and password"
                    Return False
                End If
            End If
            Return validation
        End Function

        ''' <summary>
        ''' Exceptions are shown in a message box and not passed on, so some values may already be
        ''' stored.
        ''' </summary>
        Public Sub SaveCfg()
            Try
                SaveCustomProxyCfg()
            Catch ex As Exception
                MsgBox("Error in function CustomProxyCfg.SaveCfg: Could not save proxy settings completely." & vbNewLine & ex.Message, MsgBoxStyle.Critical)
            End Try
        End Sub

        Private Sub SaveCustomProxyCfg()
            InavConfigIni.Default.SaveProxyAdress(Me.ProxyAddress)
            InavConfigIni.Default.SaveProxyPort(Me.ProxyPort)
            InavConfigIni.Default.SaveProxyUsername(ProxyEncryption.Encrypt(Me.ProxyUserName))
            InavConfigIni.Default.SaveProxyUserPassword(ProxyEncryption.Encrypt(Me.ProxyPassword))
            InavConfigIni.Default.SaveUseProxy(Me.UseProxy)
        End Sub

        Public Function GetCfg() As CustomProxyCfg
            Return GetCustomProxyCfg()
        End Function

        ''' <summary>
        ''' Overwrites this instance from the stored settings and returns Me. A name or password
        ''' that fails to decrypt becomes an empty string.
        ''' </summary>
        Private Function GetCustomProxyCfg() As CustomProxyCfg
            Me.UseProxy = InavConfigIni.Default.UseProxy()
            Me.ProxyAddress = InavConfigIni.Default.ProxyAdress()
            Me.ProxyPort = InavConfigIni.Default.ProxyPort()

            Dim intUsername As String = InavConfigIni.Default.ProxyUserName()
            Dim intPassword As String = InavConfigIni.Default.ProxyPassword()

            Try
                ProxyUserName = ProxyEncryption.Decrypt(intUsername)
            Catch ex As Exception
                ProxyUserName = ""
            End Try

            Try
                ProxyPassword = ProxyEncryption.Decrypt(intPassword)
            Catch ex As Exception
                ProxyPassword = ""
            End Try

            Return Me
        End Function

    End Class
End Namespace
