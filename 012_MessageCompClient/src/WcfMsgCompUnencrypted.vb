Imports SBPGP
Imports SBPGPKeys
Imports MessageCompClient.WcfProxy

''' <summary>
''' Sends requests and reads replies as plain text through SyncRequest, with no compression or
''' encryption. The proxy is created lazily on the first call.
''' </summary>
Public Class WcfMsgCompUnencrypted
    Implements IMessageComp
    Private m_hostname As String
    Private m_port As Integer

    Private m_proxyObj As WcfProxy.Itf
    ''' <summary>
    ''' Passed as the session argument on every SyncRequest call.
    ''' </summary>
    Private m_session As String

    Private _UserId As Integer

    Public Sub New(ByVal hostname As String, ByVal port As Integer)
        m_hostname = hostname
        m_port = port
    End Sub

    ''' <summary>
    ''' After SyncRequest, the reply is read back from inputStr and the return id from llPrcs.
    ''' </summary>
    Public Function ExecuteProcess(ByVal procNo As Integer, ByVal inXML As String) As MessageCompResponse Implements IMessageComp.ExecuteProcess
        If m_proxyObj Is Nothing Then m_proxyObj = WcfProxyCreator.CreateProxyObject(m_hostname, m_port)

        Dim llSts As Integer
        Dim llPrcs As Long
        Dim oRetWcfMsg As MessageCompResponse
        Dim lsMsg As String
        Dim oUserStr As String

        Dim inputStr As String = inXML

        llPrcs = 0
        oUserStr = ""
        lsMsg = "SrchObj"
        llSts = m_proxyObj.SyncRequest(lsMsg, inputStr, procNo, llPrcs, oUserStr, m_session)

        ' A call fails if the status is not 1 or the server sent any user message. Codes -2, -3
        ' and -5 get specific texts; everything else reports the user message.
        If llSts <> 1 Or Not String.IsNullOrEmpty(oUserStr) Then
            If llSts = -2 Then Throw New Exception("Process not found")
            If llSts = -3 Then Throw New Exception("Server process timeout")
            If llSts = -5 Then Throw New Exception("Server currently not available")

            Throw New Exception("ExecuteProcess failed " & oUserStr)
        End If


        oRetWcfMsg = New MessageCompResponse
        oRetWcfMsg.ReturnId = llPrcs
        oRetWcfMsg.ReturnStr = inputStr

        Return oRetWcfMsg
    End Function

    Public Property UserId() As Integer Implements IMessageComp.UserId
        Get
            Return _UserId
        End Get
        Set(ByVal value As Integer)
            _UserId = value
        End Set
    End Property
End Class
