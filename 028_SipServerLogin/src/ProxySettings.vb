Imports MessageCompClient.ConnectionConfig

Public Class ProxySettings

#Region " Init MessageComp "
    ''' <summary>Init SippServerCom</summary>
    Public Shared Shadows Sub InitMessageComp()
        ' Read the INI-File that contains the network interface information.
        Dim CM As New VelneZa.ConfigManager
        ' Config changes are checked first, so the options read next come from the current INI.
        CM.Check4ConfigChanges()
        Dim connectionConfig As MessageCompClient.ConnectionConfig = INavOptions.ProxyConfig.GetConnectionOptions()
        ' The same options object sets the global proxy and initialises SimpleInterface.
        MessageCompClient.ConnectionConfig.Default().SetGlobalProxy(connectionConfig)
        VelneZa.SimpleInterface.Init(connectionConfig)
    End Sub
#End Region

#Region " Save "
    Public Shared Sub SaveProxyOptions(ByVal proxyoptions As MessageCompClient.ConnectionConfig)
        INavOptions.ProxyConfig.SaveConnectionOptions(proxyoptions)
    End Sub
#End Region

End Class
