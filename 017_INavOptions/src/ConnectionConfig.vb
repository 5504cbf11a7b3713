''' <summary>
''' The proxy settings of the [Proxy] section of config.ini as ProxyConfig reads and writes them,
''' held in the shared Default instance.
''' </summary>
Public Class ConnectionConfig
    Public Property ProxyAdress As String = ""
    Public Property ProxyPort As Integer
    Public Property ProxyUserName As String = ""
    Public Property ProxyPassword As String = ""

    Private Shared _myInstance As ConnectionConfig

    Public Shared Function [Default]() As ConnectionConfig
        If _myInstance Is Nothing Then
            _myInstance = New ConnectionConfig()
        End If
        Return _myInstance
    End Function
End Class
