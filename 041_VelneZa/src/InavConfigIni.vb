' Reads and writes the application's INI settings file, which lives in the application root folder
' and must exist before the class can be used. Each getter reads one key from the file on every
' call and falls back to a built-in default when the key is missing, and each Save method writes
' one key straight back. The shared Default instance runs Init, which fixes the file path once for
' the process. CheckFormat uses that same instance to read all current values and, when the stored
' format version is not the current one, rewrites the whole file in the current layout.
Imports InavBasics.ModHelpFunctions

Public Class InavConfigIni
    ''' <summary>
    ''' Name of the settings file; Init joins it to the application root path.
    ''' </summary>
    Public Const INAV_CONFIG_INI As String = "config.ini"

    ''' <summary>
    ''' Shared instance that Default creates on first access; CheckFormat reads every setting
    ''' through it.
    ''' </summary>
    Private Shared m_Instance As InavConfigIni
    ''' <summary>
    ''' Full path of the settings file, shared by all instances; Init sets it only while it is still
    ''' empty, so the first computed path is kept for the process.
    ''' </summary>
    Private Shared m_strInifilepath As String

    ''' <summary>
    ''' Section and key names used by the getters and Save methods. CheckFormat writes the same
    ''' names as literal text, so renaming a key here also means changing the rewrite in
    ''' CheckFormat.
    ''' </summary>
    Public Const my_Section_Format = "Format"
    Public Const my_Key_Formatversion = "Version"

    Public Const my_Section_Server = "Server"
    Public Const my_Key_SipHost = "Host"
    Public Const my_Key_SipPort = "Port"
    Public Const my_Key_2ndSipPort = "2ndServerPort"

    Public Const my_Section_ImageServer = "ImageServer"
    Public Const my_Key_ImageServerURL = "URL"
    Public Const my_Key_ImageServerPort = "Port"
    Public Const my_Key_ImageServiceName = "ServiceName"
    Public Const my_Key_ImageServerFallback = "Fallback"

    Public Const my_Section_Proxy = "Proxy"
    Public Const my_Key_ProxyName = "ProxyName"
    Public Const my_Key_ProxyPort = "ProxyPort"
    Public Const my_Key_ProxyUsername = "Username"
    Public Const my_Key_ProxyPassword = "Password"
    Public Const my_Key_UseProxy = "UseProxy"

    Public Const my_Section_Update = "Update"
    Public Const my_Key_UpdateURL = "URL"
    Public Const my_Key_UpdateVorlage = "PackageName"

    ''' <summary>
    ''' Defaults that the getters return when a key is absent and that seed the locals in
    ''' CheckFormat. The port literals are strings converted to Integer, giving 1881 and 443, and
    ''' DiversePorts chooses between these two values.
    ''' </summary>
    Private Shared _DefHost As String = "sipserver2.vendor.example"
    Private Shared _DefPort As Integer = "1881"
    Private Shared _2ndDefPort As Integer = "443"

    Private Shared _DefImageServer3URL As String = "http://imageserver3.vendor.example"
    Private Shared _DefImageServer3Port As Integer = 80
    Private Shared _DefImageService3 As String = "PatentDownloadFast"

    Private Shared _ImageServerFallBackURL As String = ""

    ''' <summary>
    ''' The stored [Format] Version is compared with this value. Any other number, including a
    ''' missing key read back as 0, makes CheckFormat rewrite the file.
    ''' </summary>
    Private Shared FORMAT_VERSION As Integer = 2

    Private Shared _defUpdateURL As String = "http://www.vendor.example/download/inav/portable/"
    Private Shared _defUpdateVorlage As String = "WeldaBexStandalone.zip"

    ''' <summary>
    ''' Every construction runs Init, so creating an instance throws when the settings file is
    ''' absent.
    ''' </summary>
    Public Sub New()
        Init()
    End Sub
    ''' <summary>
    ''' Creates the shared instance lazily on first access. Because the constructor runs Init, the
    ''' first access throws if the file does not exist, and m_Instance then stays Nothing.
    ''' </summary>
    Public Shared ReadOnly Property [Default]() As InavConfigIni
        Get
            If m_Instance Is Nothing Then
                m_Instance = New InavConfigIni()
            End If
            Return m_Instance
        End Get
    End Property
    ''' <summary>
    ''' Computes the path only once. It then checks on every call that the file exists, throwing
    ''' with the path in the message, so the getters never run against a missing file.
    ''' </summary>
    Private Shared Sub Init()
        If String.IsNullOrEmpty(m_strInifilepath) Then
            m_strInifilepath = GetApplicationRootPath() & "\" & INAV_CONFIG_INI
        End If
        If (IO.File.Exists(m_strInifilepath) = False) Then
            Throw New System.Exception("File not found:" & Environment.NewLine & m_strInifilepath)
        End If
    End Sub
    ''' <summary>
    ''' Reads every current value through m_Instance, so Default must have been accessed first. Only
    ''' the keys written below survive the rewrite; any other entries are dropped.
    ''' </summary>
    Public Sub CheckFormat()
        ' Any failure during reading or rewriting is shown in a message box and is not rethrown,
        ' so the caller cannot tell whether the file was converted.
        Try
            Dim mFnr As Integer = FreeFile()
            Dim hostname As String = _DefHost
            Dim PortNo As Integer = _DefPort
            Dim Port2No As Integer = _2ndDefPort
            Dim ImageServerURL As String = _DefImageServer3URL
            Dim ImageServerPort As Integer = _DefImageServer3Port
            Dim ImageServicename As String = _DefImageService3
            Dim ImageServerFallback As String = _ImageServerFallBackURL
            Dim proxyhostname As String = ""
            Dim proxyport As Integer = 0
            Dim proxyusername As String = ""
            Dim proxypassword As String = ""
            Dim useproxy As String = ""
            Dim updateUrl As String = _defUpdateURL
            Dim updateVorlage As String = _defUpdateVorlage
            Dim gotoTest As Boolean = False
            Dim gotoLocal As Boolean = False

            ' Only an outdated or missing version leads to a rewrite. When the version already
            ' matches, the method does nothing and the defaults assigned above are never used.
            If GetProfileInt(my_Section_Format, my_Key_Formatversion, 0, m_strInifilepath) <> FORMAT_VERSION Then
                hostname = m_Instance.SipServerHost
                PortNo = m_Instance.SipServerPort
                Port2No = m_Instance.Sip2ndServerPort
                ' Makes the second port differ from the first. Port2No is passed ByRef, so only
                ' the second port can change.
                If Port2No = PortNo Then
                    DiversePorts(PortNo, Port2No)
                End If
                ImageServerURL = m_Instance.ImageServerURL
                ImageServerPort = m_Instance.ImageServerPort
                ImageServicename = m_Instance.ImageServiceName
                ImageServerFallback = m_Instance.ImageServerFallbackURL
                proxyhostname = m_Instance.ProxyAdress
                proxyport = m_Instance.ProxyPort
                proxyusername = m_Instance.ProxyUserName
                proxypassword = m_Instance.ProxyPassword
                If m_Instance.UseProxy Then
                    useproxy = "1"
                Else
                    useproxy = "0"
                End If
                updateUrl = m_Instance.UpdateURL
                updateVorlage = m_Instance.UpdateVorlage
                gotoTest = m_Instance.GotoTestServer()
                gotoLocal = m_Instance.GotoLocalServerObjDalrotia()
                ' The file is deleted only after every value has been read into locals. Deleting
                ' it earlier would make the getters return their defaults and lose the user's
                ' settings.
                System.IO.File.Delete(m_strInifilepath)
                ' Output mode creates a new file. Print adds no line breaks, so each line carries
                ' its own vbCrLf, and a blank line is added after each section.
                FileOpen(mFnr, m_strInifilepath, OpenMode.Output)
                Print(mFnr, "[Format]" & vbCrLf)
                Print(mFnr, "Version=" & CStr(FORMAT_VERSION) & vbCrLf & vbCrLf)
                Print(mFnr, "[Server]" & vbCrLf)
                Print(mFnr, "Host=" & hostname & vbCrLf)
                Print(mFnr, "Port=" & CStr(PortNo) & vbCrLf)
                Print(mFnr, "2ndServerPort=" & CStr(Port2No) & vbCrLf)
                ' Both server flags are written as 1 or 0, matching what GetProfileInt and
                ' GotoTestServer read back.
                Print(mFnr, "gototestserver=" & If(gotoTest, "1", "0") & vbCrLf)
                Print(mFnr, "gotolocalsvrobjhatl=" & If(gotoLocal, "1", "0") & vbCrLf & vbCrLf)
                Print(mFnr, "[ImageServer]" & vbCrLf)
                Print(mFnr, "URL=" & ImageServerURL & vbCrLf)
                Print(mFnr, "Port=" & CStr(ImageServerPort) & vbCrLf)
                Print(mFnr, "ServiceName=" & ImageServicename & vbCrLf)
                Print(mFnr, "Fallback=" & ImageServerFallback & vbCrLf & vbCrLf)
                Print(mFnr, "[Proxy]" & vbCrLf)
                Print(mFnr, "ProxyName=" & proxyhostname & vbCrLf)
                Print(mFnr, "ProxyPort=" & CStr(proxyport) & vbCrLf)
                Print(mFnr, "Username=" & proxyusername & vbCrLf)
                Print(mFnr, "Password=" & proxypassword & vbCrLf)
                Print(mFnr, "UseProxy=" & useproxy & vbCrLf & vbCrLf)
                Print(mFnr, "[Update]" & vbCrLf)
                Print(mFnr, "URL=" & updateUrl & vbCrLf)
                Print(mFnr, "PackageName=" & updateVorlage & vbCrLf)
                FileClose(mFnr)
            End If

        Catch ex As System.Exception
            MsgBox("Error in function InavConfigIni.CheckFormat.", MsgBoxStyle.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Each getter reads the file again on every call, with no caching, so a value saved by a Save
    ''' method is returned by the next read.
    ''' </summary>
    Public Function SipServerHost() As String
        Return GetProfileString(my_Section_Server, my_Key_SipHost, _DefHost, m_strInifilepath, True)
    End Function
    Public Function SipServerPort() As Integer
        ' The literal "Port" is the same key as my_Key_SipPort. The [ImageServer] section also
        ' uses a key named Port, but the section name keeps the two apart.
        Return GetProfileInt(my_Section_Server, "Port", _DefPort, m_strInifilepath)
    End Function
    Public Function Sip2ndServerPort() As Integer
        Return GetProfileInt(my_Section_Server, my_Key_2ndSipPort, _2ndDefPort, m_strInifilepath)
    End Function
    ''' <summary>
    ''' Examples: with both ports 1881 the second becomes 443; with both 443 it becomes 1881; with
    ''' both 8080 it becomes 1881. If the ports differ, nothing changes.
    ''' </summary>
    Private Sub DiversePorts(ByVal port1 As Integer, ByRef port2 As Integer)
        If port2 = port1 Then
            If port1 <> _DefPort And port1 <> _2ndDefPort Then
                port2 = _DefPort
            ElseIf port1 = _DefPort Then
                port2 = _2ndDefPort
            ElseIf port1 = _2ndDefPort Then
                port2 = _DefPort
            End If
        End If
    End Sub

    Public Function ImageServerURL() As String
        Return GetProfileString(my_Section_ImageServer, "URL", _DefImageServer3URL, m_strInifilepath, False)
    End Function
    Public Function ImageServerPort() As Integer
        Return GetProfileInt(my_Section_ImageServer, "Port", _DefImageServer3Port, m_strInifilepath)
    End Function
    Public Function ImageServiceName() As String
        Return GetProfileString(my_Section_ImageServer, my_Key_ImageServiceName, _DefImageService3, m_strInifilepath, False)
    End Function
    Public Function ImageServerFallbackURL() As String
        Return GetProfileString(my_Section_ImageServer, my_Key_ImageServerFallback, _ImageServerFallBackURL, m_strInifilepath, False)
    End Function

    Public Function ProxyAdress() As String
        Return GetProfileString(my_Section_Proxy, my_Key_ProxyName, "", m_strInifilepath, False)
    End Function
    Public Function ProxyPort() As Integer
        ' Nothing passed as an Integer default is 0, so a missing ProxyPort reads as 0.
        Return GetProfileInt(my_Section_Proxy, my_Key_ProxyPort, Nothing, m_strInifilepath)
    End Function
    Public Function ProxyUserName() As String
        Return GetProfileString(my_Section_Proxy, my_Key_ProxyUsername, "", 1024, m_strInifilepath, False)
    End Function
    Public Function ProxyPassword() As String
        Return GetProfileString(my_Section_Proxy, my_Key_ProxyPassword, "", 1024, m_strInifilepath, False)
    End Function
    ''' <summary>
    ''' Only "1" or "true" in any letter case count as enabled. Any other text, and a missing key
    ''' (default "0"), gives False.
    ''' </summary>
    Public Function UseProxy() As Boolean
        Dim hstr As String = GetProfileString(my_Section_Proxy, my_Key_UseProxy, "0", m_strInifilepath, False)
        Dim ret As Boolean = False
        If hstr = "1" Or hstr.ToLower.Equals("true") Then
            ret = True
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Each Save method writes its single key to the file at once; the other keys are left
    ''' unchanged.
    ''' </summary>
    Public Sub SaveProxyAdress(ByVal address As String)
        Call SetProfileString(my_Section_Proxy, my_Key_ProxyName, address, m_strInifilepath)
    End Sub
    Public Sub SaveProxyPort(ByVal port As Integer)
        Call SetProfileInt(my_Section_Proxy, my_Key_ProxyPort, port, m_strInifilepath)
    End Sub
    Public Sub SaveProxyUsername(ByVal username As String)
        Call SetProfileString(my_Section_Proxy, my_Key_ProxyUsername, username, m_strInifilepath)
    End Sub
    Public Sub SaveProxyUserPassword(ByVal password As String)
        Call SetProfileString(my_Section_Proxy, my_Key_ProxyPassword, password, m_strInifilepath)
    End Sub
    ''' <summary>
    ''' Stores the flag as 1 or 0, which UseProxy reads back as True or False.
    ''' </summary>
    Public Sub SaveUseProxy(ByVal useproxy As Boolean)
        Dim value As Integer
        If useproxy Then
            value = 1
        Else
            value = 0
        End If
        Call SetProfileInt(my_Section_Proxy, my_Key_UseProxy, value, m_strInifilepath)
    End Sub

    Public Function UpdateURL() As String
        Return GetProfileString(my_Section_Update, "URL", _defUpdateURL, m_strInifilepath, False)
    End Function
    Public Function UpdateVorlage() As String
        Return GetProfileString(my_Section_Update, my_Key_UpdateVorlage, _defUpdateVorlage, m_strInifilepath, False)
    End Function
    ''' <summary>
    ''' The integer read from the file is converted to Boolean, so any nonzero value means True and
    ''' a missing key means False.
    ''' </summary>
    Public Function GotoTestServer() As Boolean
        Return GetProfileInt(my_Section_Server, "gototestserver", 0, m_strInifilepath)
    End Function
    Public Function GotoLocalServerObjDalrotia() As Boolean
        Return GetProfileInt(my_Section_Server, "gotolocalsvrobjhatl", 0, m_strInifilepath)
    End Function

End Class
