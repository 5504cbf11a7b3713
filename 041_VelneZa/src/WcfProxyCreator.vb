Imports System.ServiceModel
Imports VelneZa.WcfProxy

Public Class WcfProxyCreator
    ''' <summary>
    ''' Builds a BasicHttpBinding channel with security mode None, message and string quotas raised
    ''' to Int32.MaxValue, and unbounded open and receive timeouts. Only the send timeout, given in
    ''' minutes, bounds a call, so an nSendTimeOut of 5 allows five minutes.
    ''' </summary>
    Private Shared Function CreateBasicHttpProxyObject(endPointAdrS As String, nSendTimeOut As Integer) As WcfProxy.Itf
        Dim myBinding = New BasicHttpBinding
        Dim myEndpoint As New EndpointAddress(endPointAdrS)
        myBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Windows
        myBinding.Security.Mode = BasicHttpSecurityMode.None
        myBinding.ReaderQuotas.MaxStringContentLength = Int32.MaxValue
        myBinding.MaxReceivedMessageSize = Int32.MaxValue
        myBinding.OpenTimeout = System.TimeSpan.MaxValue
        myBinding.ReceiveTimeout = System.TimeSpan.MaxValue
        myBinding.SendTimeout = System.TimeSpan.FromMinutes(nSendTimeOut)

        ' The channel is created directly from the binding and address, so no configuration file
        ' entry is read.
        Return ChannelFactory(Of WcfProxy.Itf).CreateChannel(myBinding, myEndpoint)
    End Function

    ''' <summary>
    ''' Uses the same settings as the basic builder, on a WSHttpBinding, also with security mode
    ''' None.
    ''' </summary>
    Private Shared Function CreateWSProxyObject(endPointAdrS As String, nSendTimeOut As Integer) As WcfProxy.Itf
        Dim myBinding As New WSHttpBinding
        Dim myEndpoint As New EndpointAddress(endPointAdrS)
        myBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Windows
        myBinding.Security.Mode = SecurityMode.None
        myBinding.ReaderQuotas.MaxStringContentLength = Int32.MaxValue
        myBinding.MaxReceivedMessageSize = Int32.MaxValue
        myBinding.OpenTimeout = System.TimeSpan.MaxValue
        myBinding.ReceiveTimeout = System.TimeSpan.MaxValue
        myBinding.SendTimeout = System.TimeSpan.FromMinutes(nSendTimeOut)

        Return ChannelFactory(Of WcfProxy.Itf).CreateChannel(myBinding, myEndpoint)
    End Function

    ''' <summary>
    ''' Both branches build the same address from http, the host name, the port and the fixed path
    ''' MsgCompWCFSvc. Only the binding differs, chosen by the flag.
    ''' </summary>
    Friend Shared Function CreateProxyObject(hostname As String, port As Integer, m_bWsHttpBinding As Boolean, nSendTimeOut As Integer) As WcfProxy.Itf
        Dim proxyObj As WcfProxy.Itf

        If m_bWsHttpBinding Then
            proxyObj = CreateWSProxyObject("http://" & hostname & ":" & port.ToString & "/MsgCompWCFSvc", nSendTimeOut)
        Else
            proxyObj = CreateBasicHttpProxyObject("http://" & hostname & ":" & port.ToString & "/MsgCompWCFSvc", nSendTimeOut)
        End If

        Return proxyObj
    End Function

    Friend Shared Function CreateUserServerProxyObject(svrAddr As String, nSendTimeOut As Integer) As WcfProxy.UserServerItf
        ' Backslashes become forward slashes before EndpointAddress parses the text, so an address
        ' typed with backslashes still forms a URI.
        svrAddr = svrAddr.Replace("\", "/")

        Dim myEndpoint As New EndpointAddress(svrAddr)
        Dim myBinding As New WSHttpBinding With {
            .TransactionFlow = False,
            .SendTimeout = System.TimeSpan.FromMinutes(nSendTimeOut)
        }

        myBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Windows
        ' Unlike the two builders above, this binding uses transport security with Windows client
        ' credentials, and transaction flow is off. The size quotas and timeouts match theirs.
        myBinding.Security.Mode = SecurityMode.Transport
        myBinding.ReaderQuotas.MaxStringContentLength = Int32.MaxValue
        myBinding.MaxReceivedMessageSize = Int32.MaxValue
        myBinding.OpenTimeout = System.TimeSpan.MaxValue
        myBinding.ReceiveTimeout = System.TimeSpan.MaxValue

        Return ChannelFactory(Of WcfProxy.UserServerItf).CreateChannel(myBinding, myEndpoint)
    End Function

End Class
