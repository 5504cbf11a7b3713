' Reads and writes proxy settings in the Proxy section of config.ini, located in the application's
' startup folder. Saving loads the existing file, overwrites four keys and writes it back; the
' user name and password pass through ProxyEncryption.Encrypt on the way out and Decrypt on the
' way in. Reading assigns each value through ConnectionConfig.Default() and returns that object.
' Both methods throw if the file cannot be loaded.
Imports MessageCompClient
Imports System
Imports IxsaLix

Public Class ProxyConfig

    Public Shared Sub SaveConnectionOptions(ByVal proxyoptions As ConnectionConfig)
        Dim cfgfile As String
        Dim Config As IniFile

        cfgfile = Application.StartupPath & "\config.ini"
        Config = New IniFile()
        ' The file must already exist and load, because saving only updates keys in it.
        If Not Config.TryLoad(cfgfile) Then Throw New Exception("could not read " & cfgfile)
        Config.ValStr("Proxy", "ProxyName") = proxyoptions.ProxyAdress
        Config.ValStr("Proxy", "ProxyPort") = proxyoptions.ProxyPort.ToString
        Config.ValStr("Proxy", "username") = ProxyEncryption.Encrypt(proxyoptions.ProxyUserName)
        Config.ValStr("Proxy", "password") = ProxyEncryption.Encrypt(proxyoptions.ProxyPassword)
        Config.Save()
    End Sub

    Public Shared Function GetConnectionOptions() As ConnectionConfig
        Dim cfgfile As String
        Dim Config As IniFile

        cfgfile = Application.StartupPath & "\config.ini"
        Config = New IniFile()
        If Not Config.TryLoad(cfgfile) Then Throw New Exception("could not read " & cfgfile)

        ConnectionConfig.Default().ProxyAdress = Config.GetValue("Proxy", "ProxyName", "")
        ' The stored value is read as a 64-bit integer and narrowed with CInt, so a number outside
        ' the Integer range raises an OverflowException.
        ConnectionConfig.Default().ProxyPort = CInt(Config.ValInt64("Proxy", "ProxyPort"))

        ' A value that fails to decrypt, such as one edited by hand, becomes an empty string so
        ' the rest of the settings still load.
        Try
            ConnectionConfig.Default().ProxyUserName = ProxyEncryption.Decrypt(Config.GetValue("Proxy", "username", ""))
        Catch ex As Exception
            ConnectionConfig.Default().ProxyUserName = ""
        End Try

        Try
            ConnectionConfig.Default().ProxyPassword = ProxyEncryption.Decrypt(Config.GetValue("Proxy", "password", ""))
        Catch ex As Exception
            ConnectionConfig.Default().ProxyPassword = ""
        End Try

        Return ConnectionConfig.Default
    End Function

End Class
