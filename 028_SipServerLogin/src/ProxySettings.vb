' Prepares the message component's connection: InitMessageComp checks for config changes, applies
' the stored proxy configuration globally, then initializes the server, while SaveProxyOptions
' persists a given proxy configuration.
Imports VelneZa.MessageCompClient

Public Class ProxySettings

#Region " Init MessageComp "
    ''' <summary>Init SippServerCom</summary>
    Public Shared Shadows Sub InitMessageComp()
        ' Read the INI-File that contains the network interface information.
        Dim CM As New VelneZa.ConfigManager
        CM.Check4ConfigChanges()
        Dim connectionConfig As CustomProxyCfg = CustomProxyCfg.Default().GetCfg()
        CustomProxyCfg.Default().SetGlobalProxy(connectionConfig)
        VelneZa.SimpleInterface.InitServer("")
    End Sub
#End Region

#Region " Save "
    Public Shared Sub SaveProxyOptions(ByVal proxyoptions As CustomProxyCfg)
        proxyoptions.SaveCfg()
    End Sub
#End Region

End Class
