Imports System.Net

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class ProxyManager

    ''' <summary>
    ''' Shared by every ProxyManager instance. Once it is True, SetProxy returns True without
    ''' rereading config or retesting reachability, until a call passes setNew = True.
    ''' </summary>
    Public Shared proxyIsSet As Boolean 'false
    ''' <summary>
    ''' The proxy SetProxy chose: either one built from the config's Proxy section or the process
    ''' default. UpdateManager hands it to downloads, and SetNewNetwrkCredentials replaces its
    ''' credentials.
    ''' </summary>
    Public Shared proxy As IWebProxy
    ''' <summary>
    ''' Holds credentials typed into the dialog or read from config. SetProxy turns Nothing into
    ''' empty strings so the comparisons with "" elsewhere hold.
    ''' </summary>
    Public Shared proxyUsrNme As String
    Public Shared proxyPwd As String

    ''' <summary>
    ''' Counts retries after HTTP 407 answers in CheckTxtFile. It is per instance, so a new
    ''' ProxyManager starts again at zero.
    ''' </summary>
    Private errCount As Integer

    ''' <summary>
    ''' Sets the process-wide default proxy and then checks that a message URL is reachable through
    ''' it. The SyncLock on the instance only serializes calls on this same object, while the fields
    ''' it changes are shared.
    ''' </summary>
    Public Function SetProxy(Optional ByVal setNew As Boolean = False) As Boolean
        SyncLock Me

            Dim proxyNme As String = ""
            Dim proxyPort As Integer = 0

            If proxyUsrNme Is Nothing Then proxyUsrNme = ""
            If proxyPwd Is Nothing Then proxyPwd = ""
            If setNew = True Then proxyIsSet = False
            If proxyIsSet = False Then

                ' Turns off the Expect: 100-continue handshake for all later requests in the
                ' process.
                ServicePointManager.Expect100Continue = False

                ' A non-empty ProxyName in config wins. The ByRef arguments receive the name, the
                ' port and, when no user name is held yet, the decrypted credentials.
                If GetProxyFromConfig(proxyNme, proxyPort, proxyUsrNme, proxyPwd) = True Then
                    proxy = New WebProxy(proxyNme, proxyPort)

                    ' With no user name, the default Windows credentials are sent to the
                    ' configured proxy.
                    If proxyUsrNme = "" Then
                        proxy.Credentials = GetDefaultNetwrkCredentials()
                    Else
                        Dim custCredentials As NetworkCredential = New NetworkCredential(proxyUsrNme, proxyPwd)
                        proxy.Credentials = custCredentials
                    End If

                    WebRequest.DefaultWebProxy = proxy
                Else
                    ' Keeps any existing default proxy and uses the system proxy settings only
                    ' when none is set.
                    If WebRequest.DefaultWebProxy Is Nothing = True Then WebRequest.DefaultWebProxy = WebRequest.GetSystemWebProxy


                    Dim curCred As NetworkCredential = GetDefaultNetwrkCredentials()

                    ' Held credentials replace the defaults only when both user name and password
                    ' are non-empty and the default credential's user name and password are both
                    ' empty.
                    If (proxyUsrNme <> "") And (proxyPwd <> "") And curCred.UserName = "" And curCred.Password = "" Then
                        curCred = New NetworkCredential(proxyUsrNme, proxyPwd)
                        WebRequest.DefaultWebProxy.Credentials = curCred
                    Else
                        WebRequest.DefaultWebProxy.Credentials = curCred
                    End If

                    proxy = WebRequest.DefaultWebProxy

                End If
                ' Marked as set before the reachability test, so a failed test still leaves
                ' proxyIsSet True.
                proxyIsSet = True
                Return IsValidProxy(proxy)
            Else
                Return True
            End If

        End SyncLock
    End Function

    ''' <summary>
    ''' Converts DefaultCredentials to a NetworkCredential and uses DefaultNetworkCredentials
    ''' instead when its user name is empty. An exception during that check is swallowed and the
    ''' first value is returned.
    ''' </summary>
    Private Function GetDefaultNetwrkCredentials() As NetworkCredential
        Dim dName As NetworkCredential = CredentialCache.DefaultCredentials
        Try
            If dName.UserName = "" Then
                dName = CredentialCache.DefaultNetworkCredentials
            End If
        Catch ex As Exception

        End Try

        Return dName
    End Function

    ''' <summary>
    ''' A null proxy fails. Otherwise the primary message URL is tried, then the secondary. Only
    ''' when both fail does the user's Yes/No answer decide the result.
    ''' </summary>
    Private Function IsValidProxy(ByVal proxy As IWebProxy) As Boolean
        If proxy Is Nothing Then Return False

        'the file contains an IP address at which the application should connect
        Dim tl As New Tools
        ' Both addresses come from the Portable section of the config, with built-in defaults when
        ' the keys are blank.
        Dim msgUrl As String = tl.GetIniVal("config.ini", "Portable", "downMsg", "http://www.updates-a.example/download/downMsg.txt", tl.GetConfigPath)
        Dim msgUrl2 As String = tl.GetIniVal("config.ini", "Portable", "downMsg2", "http://www.updates-b.example/download/downMsg.txt", tl.GetConfigPath)
        If CheckTxtFile(msgUrl, proxy) = False Then
            If CheckTxtFile(msgUrl2, proxy) = False Then
                Dim msgStr As String = "unable to reach:" & Environment.NewLine & msgUrl & Environment.NewLine & msgUrl2 & Environment.NewLine & "continue anyway?"
                Dim result As Microsoft.VisualBasic.MsgBoxResult = MsgBox(msgStr, Microsoft.VisualBasic.MsgBoxStyle.YesNo)

                If result = Microsoft.VisualBasic.MsgBoxResult.Yes Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return True
            End If
        Else
            Return True

        End If
    End Function

    ''' <summary>
    ''' Fetches the text with a wait of 50 polls, about five seconds in DownloadStringData. Text
    ''' that is just "msg:" passes. Text IsIpAdr accepts becomes Server Host when it differs. Any
    ''' other text is shown to the user and fails.
    ''' </summary>
    Private Function CheckTxtFile(ByVal webAdr As String, ByVal proxy As IWebProxy) As Boolean
        Dim wc As New WebCall
        Dim ret As String = ""

        If wc.DownloadStringData(webAdr, proxy, 50, ret) = True Then
            ' Trimming makes a trailing newline in the text file harmless.
            If ret.Trim = "msg:" Then
                Return True
            Else
                Dim tl As New Tools
                ' IsIpAdr takes ret ByRef and rewrites it, so from here ret holds the trimmed
                ' remainder, not the raw text.
                If tl.IsIpAdr(ret) = True Then
                    If tl.GetIniVal("config.ini", "Server", "Host", "", tl.GetConfigPath) <> ret Then
                        tl.SetIniVal("config.ini", "Server", "Host", ret, tl.GetConfigPath)
                        MsgBox("server address switched to:  " & ret)
                    End If

                    Return True
                Else
                    MsgBox(ret)
                    Return False
                End If
            End If

        Else
            ' A 407 (proxy authentication required) in the error text allows three retries. At
            ' errCount 0 the held user name is kept, so no dialog appears if one exists. At 1 and
            ' 2 the credentials are cleared, so the dialog prompts again. At 3 False is returned.
            If ret.Contains("(407)") <> False And errCount < 3 Then

                If errCount > 0 Then
                    proxyUsrNme = ""
                    proxyPwd = ""
                End If

                errCount = errCount + 1
                SetNewNetwrkCredentials()
                ' Retries with the same proxy object, whose Credentials SetNewNetwrkCredentials
                ' has just replaced.
                Return CheckTxtFile(webAdr, proxy)
            Else
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns True without reading the file when proxyNme already has text. Otherwise it loads the
    ''' Proxy section and succeeds only for a non-empty ProxyName. Exceptions give False.
    ''' </summary>
    Public Function GetProxyFromConfig(ByRef proxyNme As String, ByRef proxyPort As Integer, ByRef proxyUsr As String, ByRef proxyPw As String) As Boolean
        Dim one As New Tools
        Dim fPath As String = one.GetConfigPath
        Try
            If proxyNme <> "" Then Return True

            fPath = one.GetConfigPath
            GetProxyInfoFromConfig(fPath, proxyNme, proxyPort, proxyUsr, proxyPw)
            If proxyNme <> "" Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' User name and password are stored encrypted and decrypted here. They are copied out only
    ''' when the shared proxyUsrNme is empty and the stored user name is not, so credentials already
    ''' in memory take precedence.
    ''' </summary>
    Private Sub GetProxyInfoFromConfig(ByVal path As String, ByRef proxyNme As String, ByRef proxyPort As Integer, ByRef proxyUsr As String, ByRef proxyPw As String)
        Dim one As New Tools
        Dim decryptTool As New DataEncryptionUnit
        Dim usr As String = decryptTool.Decrypt(one.GetIniVal("config.ini", "Proxy", "username", "", path))
        Dim pwd As String = decryptTool.Decrypt(one.GetIniVal("config.ini", "Proxy", "password", "", path))
        proxyNme = one.GetIniVal("config.ini", "Proxy", "ProxyName", "", path)
        ' A blank ProxyPort gives the default, which converts to port 0.
        proxyPort = one.GetIniVal("config.ini", "Proxy", "ProxyPort", 0, path)

        If proxyUsrNme = "" And usr <> "" Then
            proxyUsr = usr
            proxyPw = pwd
        End If
    End Sub

    ''' <summary>
    ''' Encrypts the shared proxyPwd and proxyUsrNme fields and writes them into the Proxy section.
    ''' </summary>
    Private Sub SetProxyUsrInfoInConfig(ByVal proxyUsr As String, ByVal proxyPw As String)
        Dim one As New Tools
        Dim fPath As String = one.GetConfigPath
        Dim encryptTool As New DataEncryptionUnit
        one.SetIniVal("config.ini", "Proxy", "password", encryptTool.Encrypt(proxyPwd), fPath)
        one.SetIniVal("config.ini", "Proxy", "username", encryptTool.Encrypt(proxyUsrNme), fPath)
    End Sub

    ''' <summary>
    ''' Shows the dialog only when no user name is held, then applies the current credentials to the
    ''' shared proxy and makes it the process default. The proxy must already be assigned, which
    ''' SetProxy does before IsValidProxy runs.
    ''' </summary>
    Private Sub SetNewNetwrkCredentials()
        'pop up form

        Dim inputUsrInf As New FormInsertProxyInfo
        If proxyUsrNme = "" Then
            inputUsrInf.ShowDialog()
            proxyUsrNme = inputUsrInf.usrNme
            proxyPwd = inputUsrInf.pwd


            ' Credentials are written to config only when the user ticked the save box.
            If inputUsrInf.cBxSve.Checked = True Then
                SetProxyUsrInfoInConfig(proxyUsrNme, proxyPwd)
            End If

        End If

        Dim newCredentials As New NetworkCredential(proxyUsrNme, proxyPwd)
        proxy.Credentials = newCredentials
        WebRequest.DefaultWebProxy = proxy

    End Sub

End Class
