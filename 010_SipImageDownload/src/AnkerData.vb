' Keeps process-wide image server settings in shared fields, loads them lazily on first read, and
' supplies a WCF binding factory. The UseNewImageServer and PatDownloadURL getters both go through
' DownloadOptions, which runs Download once under a lock and then sets the done flag.
' SetImageServerAddress sets that flag directly, so no download happens after it. Reset, which
' SetUserId calls when the id changes, only clears the flag. The next getter therefore reloads,
' and the old values stay readable until then.
Imports System.ServiceModel

Public Class ServerOptions
    'store settings in static class
    Private Shared sh_OptLock As New Object
    ''' <summary>
    ''' Reset clears this flag, and DownloadOptions and SetImageServerAddress set it; only
    ''' DownloadOptions reads or writes it under sh_OptLock.
    ''' </summary>
    Private Shared sh_OptDownloladDone As Boolean = False
    Private Shared sh_UseNewImageServer As Boolean = False
    Private Shared sh_PatDownloadURL As String = ""

    ''' <summary>
    ''' Starts at 0, so SetUserId(0) on first use does not trigger Reset, while SetUserId(42) does.
    ''' </summary>
    Private Shared sh_UserId As Int64 = 0
    Private Shared sh_AllowReset As Boolean = True

    Public Shared Sub SetUserId(ByVal inUserId As Int64)
        If inUserId <> sh_UserId Then
            'user changed -> reset settings
            sh_UserId = inUserId
            Reset()
        End If
    End Sub
    Public Shared Sub Reset()
        ' With AllowReset False, the loaded or explicitly set values stay in force across user
        ' changes.
        If AllowReset = True Then
            sh_OptDownloladDone = False
        End If
    End Sub
    Public Shared Sub SetImageServerAddress(ByVal adr As String)
        sh_OptDownloladDone = True
        sh_UseNewImageServer = True
        sh_PatDownloadURL = adr
    End Sub

    Public Shared ReadOnly Property UseNewImageServer() As Boolean
        Get
            DownloadOptions()
            Return sh_UseNewImageServer
        End Get
    End Property
    Public Shared ReadOnly Property PatDownloadURL() As String
        Get
            DownloadOptions()
            Return sh_PatDownloadURL
        End Get
    End Property
    Public Shared Property AllowReset() As Boolean
        Set(ByVal value As Boolean)
            sh_AllowReset = value
        End Set
        Get
            Return sh_AllowReset
        End Get
    End Property

    Private Shared Sub DownloadOptions()
        SyncLock sh_OptLock
            If sh_OptDownloladDone = False Then
                Download()
                ' The flag is set even when Download logged an exception, so a failed load is not
                ' retried until Reset.
                sh_OptDownloladDone = True
            End If
        End SyncLock
    End Sub
    Private Shared Sub Download()
        Try
            Dim srvNetwork As VelneZa.ServerNetworkOptions = VelneZa.ServerNetworkOptions.NetworkOptions
            Dim srvUser As VelneZa.ServerUserOptions = VelneZa.ServerUserOptions.UserOptions
            Dim bOk As Boolean = False
            ' Network settings take precedence over user settings. When neither enables the image
            ' server, it stays off with no address.
            sh_UseNewImageServer = False
            sh_PatDownloadURL = ""
            If srvNetwork.ValBool("UseNewImageServer") Then
                Common.Diagnostics.Log.Write("ImageServer: Use network settings = TRUE")
                sh_UseNewImageServer = True
                sh_PatDownloadURL = srvNetwork.ValStr("PatDownloadURL")
                bOk = True
            ElseIf srvUser.ValBool("UseNewImageServer") Then
                Common.Diagnostics.Log.Write("ImageServer: Use user settings = TRUE")
                sh_UseNewImageServer = True
                sh_PatDownloadURL = srvUser.ValStr("PatDownloadURL")
                bOk = True
            End If
            If bOk = True Then
                Common.Diagnostics.Log.Write("ImageServer: PatDownloadURL = " & sh_PatDownloadURL)
            Else
                Common.Diagnostics.Log.Write("ImageServer: Use image server = FALSE")

            End If
        Catch ex As Exception
            Common.Diagnostics.Log.Write("ImageDownload::ServerOptions: " & ex.Message)
        End Try
    End Sub
End Class
Public Class WCF
    Public Shared Function GetHTTPBinding() As System.ServiceModel.WSHttpBinding
        Dim binding As New WSHttpBinding()
        binding.TransactionFlow = False
        binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Windows
        binding.Security.Mode = SecurityMode.None
        ' These limits, together with MaxReceivedMessageSize at the same value, let the contract's
        ' large byte array replies arrive in one message.
        binding.ReaderQuotas.MaxStringContentLength = Integer.MaxValue
        binding.ReaderQuotas.MaxArrayLength = Integer.MaxValue
        binding.MaxReceivedMessageSize = 2147483647
        ' Opening a connection and waiting for received messages never time out; only sending is
        ' capped, at five minutes.
        binding.OpenTimeout = TimeSpan.MaxValue
        binding.ReceiveTimeout = TimeSpan.MaxValue
        binding.SendTimeout = TimeSpan.FromMinutes(5)
        Return binding
    End Function
End Class
