Imports System.Text
Imports SBPGP
Imports SBPGPKeys
Imports System.IO
Imports MessageCompClient.WcfProxy

Public Class WcfMsgComp
    Implements IMessageComp

    ''' <summary>
    ''' Host and port are kept so that ExecuteProcess can build a new proxy from the same endpoint
    ''' when m_proxyObj is Nothing.
    ''' </summary>
    Private m_hostname As String
    Private m_port As Integer

    ''' <summary>
    ''' Holds the per-connection key material as base64 strings, plus the session string that the
    ''' server issues. Init must have run before Encrypt or Decrypt can use these values.
    ''' pubKeySvrTme and snStr are sent along with every encrypted request.
    ''' </summary>
    Private Class Session
        Public pubKeyClient, pvtKeyClient, pubKeySvr, pubKeySvrTme, snStr As String

        ''' <summary>
        ''' The session string and the client public key are passed to the server together with the
        ''' server key fields. A status of 1 is the only success value; any other status throws,
        ''' with the server's user message appended.
        ''' </summary>
        Public Sub GetServerKey(ByVal proxyObj As WcfProxy.Itf)
            Dim oUserStr As String = ""

            Dim lResult As Integer = proxyObj.GetPubKeys(Me.snStr, Me.pubKeyClient, _
                                       Me.pubKeySvr, Me.pubKeySvrTme, oUserStr)

            If lResult <> 1 Then Throw New Exception("Get Public Key from server failed " & oUserStr)
        End Sub

        ''' <summary>
        ''' The order matters. The key pair must exist before GetSnStr sends the public key, and
        ''' snStr must be set before GetServerKey sends it.
        ''' </summary>
        Public Sub Init(ByVal proxy As WcfProxy.Itf)
            CreateKeyPair(pubKeyClient, pvtKeyClient)
            GetSnStr(proxy, pubKeyClient)
            GetServerKey(proxy)
        End Sub

        Public Sub GetSnStr(ByVal proxyObj As WcfProxy.Itf, ByVal pubKeyClient As String)
            Dim lResult As Integer = 0
            Dim oUserStr As String = ""

            lResult = proxyObj.GetSnStr(Me.snStr, pubKeyClient, oUserStr)

            If lResult <> 1 Then Throw New Exception("Get session string failed " & oUserStr)
        End Sub

        ''' <summary>
        ''' Generates a new PGP secret key. It serializes the whole secret key, then only its public
        ''' part, each through a fresh MemoryStream into base64, and returns both through the ByRef
        ''' arguments. The generated key object is disposed once both strings exist.
        ''' </summary>
        Public Sub CreateKeyPair(ByRef pubKeyStrng As String, ByRef pvtKeyStrng As String)
            Dim pgpkey As New TElPGPSecretKey
            pgpkey.Generate("", 2048, 3, 2048, 16, "username", 0)

            Dim memStrm As New MemoryStream
            Dim binBfr As Byte()
            pgpkey.SaveToStream(memStrm, False)
            memStrm.Seek(0, SeekOrigin.Begin)
            binBfr = memStrm.ToArray
            pvtKeyStrng = Convert.ToBase64String(binBfr)
            memStrm.Close()
            memStrm.Dispose()
            binBfr = Nothing

            memStrm = New MemoryStream
            pgpkey.PublicKey.SaveToStream(memStrm, False)
            memStrm.Seek(0, SeekOrigin.Begin)
            binBfr = memStrm.ToArray
            pubKeyStrng = Convert.ToBase64String(binBfr)
            memStrm.Close()
            memStrm.Dispose()

            pgpkey.Dispose()
        End Sub

        ''' <summary>
        ''' Builds a new keyring holding only the server public key, decoded from the base64 in
        ''' pubKeySvr. The caller owns the returned keyring; Encrypt disposes it through Using.
        ''' </summary>
        Public Function GetPubKeyring() As TElPGPKeyring
            Dim memStreamRcvr As New MemoryStream
            Dim pubKeyRcvr As TElPGPPublicKey
            Dim binBfr() As Byte

            binBfr = Convert.FromBase64String(pubKeySvr)
            pubKeyRcvr = New TElPGPPublicKey
            GetPubKeyring = New TElPGPKeyring

            memStreamRcvr.Write(binBfr, 0, binBfr.Length)
            memStreamRcvr.Flush()
            ' The stream is rewound after writing so that LoadFromStream reads from the first byte
            ' rather than from the end.
            memStreamRcvr.Seek(0, SeekOrigin.Begin)
            pubKeyRcvr.LoadFromStream(memStreamRcvr)
            GetPubKeyring.AddPublicKey(pubKeyRcvr)
            pubKeyRcvr.Dispose()
            memStreamRcvr.Close()
            memStreamRcvr.Dispose()
        End Function

        ''' <summary>
        ''' Same pattern as GetPubKeyring, but for the client's secret key. Decrypt uses it to open
        ''' replies that the server encrypted for this client.
        ''' </summary>
        Public Function GetPvtKeyring() As TElPGPKeyring
            Dim memStreamRcvr As New MemoryStream
            Dim pvtKeyRcvr As TElPGPSecretKey
            Dim binBfr() As Byte
            Dim strKey As String

            strKey = pvtKeyClient

            binBfr = Convert.FromBase64String(strKey)

            pvtKeyRcvr = New TElPGPSecretKey
            memStreamRcvr.Write(binBfr, 0, binBfr.Length)
            memStreamRcvr.Flush()
            memStreamRcvr.Seek(0, SeekOrigin.Begin)
            pvtKeyRcvr.LoadFromStream(memStreamRcvr)

            GetPvtKeyring = New TElPGPKeyring()
            GetPvtKeyring.AddSecretKey(pvtKeyRcvr)

            memStreamRcvr.Close()
            memStreamRcvr.Dispose()
        End Function

    End Class

    Private m_sess As Session
    Private m_proxyObj As WcfProxy.Itf
    Private m_userid As Integer
    ''' <summary>
    ''' Set only while ExecuteProcess is retrying after a key refresh, so that a second key-related
    ''' failure cannot start another retry.
    ''' </summary>
    Private m_keyRetry As Boolean


    ''' <summary>
    ''' The constructor already talks to the server. It creates the proxy, generates keys, fetches a
    ''' session string and fetches the server key, so any failure in those calls surfaces as an
    ''' exception from New.
    ''' </summary>
    Public Sub New(ByVal hostname As String, ByVal port As Integer)
        m_hostname = hostname
        m_port = port
        SetLicenceKey()
        m_sess = New Session
        m_proxyObj = WcfProxyCreator.CreateProxyObject(m_hostname, m_port)
        m_sess.Init(m_proxyObj)
    End Sub

    Public ReadOnly Property HostName() As String
        Get
            Return m_hostname
        End Get
    End Property

    Public ReadOnly Property Port() As Integer
        Get
            Return m_port
        End Get
    End Property

    Public Property UserId() As Integer Implements IMessageComp.UserId
        Get
            Return m_userid
        End Get
        Set(ByVal value As Integer)
            m_userid = value
        End Set
    End Property


    Private Sub SetLicenceKey()
        SBUtils.__Global.SetLicenseKey("YOUR-SECUREBLACKBOX-LICENSE-KEY")
    End Sub

    ''' <summary>
    ''' The request is compressed, PGP-encrypted with the server key, sent with SyncEncRequest, and
    ''' the reply is then decrypted with the client secret key and decompressed. After the call, the
    ''' code reads the reply from inputStr and the return id from llPrcs.
    ''' </summary>
    Public Function ExecuteProcess(ByVal procNo As Integer, ByVal inXML As String) As MessageCompResponse Implements IMessageComp.ExecuteProcess
        If m_proxyObj Is Nothing Then m_proxyObj = WcfProxyCreator.CreateProxyObject(m_hostname, m_port)

        Dim llSts As Integer
        Dim llPrcs As Long
        Dim oRetWcfMsg As MessageCompResponse
        Dim lsMsg As String
        Dim oUserStr As String

        Dim inputStr As String = inXML
        inputStr = Compression.Compress(inputStr)

        inputStr = Encrypt(inputStr, m_sess, m_proxyObj)

        llPrcs = 0
        oUserStr = ""
        lsMsg = "SrchObj"

        llSts = m_proxyObj.SyncEncRequest(lsMsg, inputStr, procNo, llPrcs, m_sess.pubKeySvrTme, oUserStr, m_sess.snStr, "")

        ' A call counts as failed if the status is not 1, or if the server sent any user message,
        ' even when the status is 1.
        If llSts <> 1 Or Not String.IsNullOrEmpty(oUserStr) Then
            ' For status -1 or -4, the server key is fetched again and the whole call is repeated
            ' once. If the retry also fails with -1 or -4, m_keyRetry is True, so execution falls
            ' through to the generic exception. Finally clears the flag so that later calls may
            ' retry again.
            If (llSts = -1 Or llSts = -4) And Not m_keyRetry Then
                m_sess.GetServerKey(m_proxyObj)
                m_keyRetry = True
                Try
                    Return ExecuteProcess(procNo, inXML)
                Finally
                    m_keyRetry = False
                End Try
            End If

            If llSts = -2 Then Throw New Exception("Process not found")
            If llSts = -3 Then Throw New Exception("Server process timeout")
            If llSts = -5 Then Throw New Exception("Server currently not available")

            Throw New Exception("ExecuteProcess failed " & oUserStr)
        End If


        oRetWcfMsg = New MessageCompResponse
        oRetWcfMsg.ReturnId = llPrcs
        ' A reply that is empty or only whitespace skips decryption and is returned unchanged in
        ' ReturnStr.
        If inputStr.Trim <> "" Then
            inputStr = Decrypt(inputStr)
            inputStr = Compression.Decompress(inputStr)
        End If
        oRetWcfMsg.ReturnStr = inputStr

        Return oRetWcfMsg
    End Function


    ''' <summary>
    ''' Text is turned into bytes with Encoding.Default, the system ANSI code page, so Decrypt must
    ''' decode with the same encoding. The binary (unarmored) PGP output is base64-encoded to travel
    ''' as a string.
    ''' </summary>
    Private Function Encrypt(ByVal inputStrng As String, ByVal sessn As Session, _
                            ByVal proxy As WcfProxy.Itf) As String
        Dim encrText As Byte() 'cipher text
        Using pgpwrtr As New TElPGPWriter
            Dim bfrByt As Byte()
            Dim strngByt As Text.Encoding = Text.Encoding.Default
            Dim memStreamInp As New MemoryStream
            Dim memStreamOut As New MemoryStream

            bfrByt = strngByt.GetBytes(inputStrng)
            memStreamInp.Write(bfrByt, 0, bfrByt.Length)
            memStreamInp.Flush()
            memStreamInp.Seek(0, SeekOrigin.Begin)

            pgpwrtr.Armor = False
            pgpwrtr.ArmorHeaders.Clear()
            pgpwrtr.ArmorHeaders.Add("Version: EldoS OpenPGPBlackbox (.NET edition)")
            pgpwrtr.ArmorBoundary = "PGP MESSAGE"
            pgpwrtr.Compress = False
            pgpwrtr.EncryptionType = TSBPGPEncryptionType.etPublicKey
            pgpwrtr.Protection = SBPGPConstants.TSBPGPProtectionType.ptLow
            pgpwrtr.Passphrases.Clear()
            pgpwrtr.SymmetricKeyAlgorithm = 3
            pgpwrtr.Timestamp = Date.Now
            pgpwrtr.UseNewFeatures = False
            pgpwrtr.UseOldPackets = False
            ' The keyring is built fresh from pubKeySvr on every call. A key refreshed by
            ' GetServerKey is therefore used on the next encryption.
            Using encKeys As TElPGPKeyring = m_sess.GetPubKeyring()
                pgpwrtr.EncryptingKeys = encKeys
                pgpwrtr.Encrypt(memStreamInp, memStreamOut, 0)
            End Using
            memStreamOut.Seek(0, SeekOrigin.Begin)
            encrText = memStreamOut.ToArray
            memStreamInp.Close()
            memStreamInp.Dispose()
            memStreamOut.Close()
            memStreamOut.Dispose()
        End Using
        Return Convert.ToBase64String(encrText)   'encoded cipher text
    End Function


    ''' <summary>
    ''' Reverses Encrypt. It base64-decodes the input, runs DecryptAndVerify with the client secret
    ''' keyring, and decodes the plaintext with Encoding.Default.
    ''' </summary>
    Private Function Decrypt(ByVal encStrng As String) As String
        Dim decryptedText As Byte()
        Dim strngByt As System.Text.Encoding = System.Text.Encoding.Default

        Using pgprdr As New TElPGPReader
            Dim bfrByt As Byte()
            Dim memStreamInp As MemoryStream
            Dim memStreamOut As New MemoryStream
            memStreamInp = New MemoryStream

            bfrByt = Convert.FromBase64String(encStrng)
            memStreamInp.Write(bfrByt, 0, bfrByt.Length)
            memStreamInp.Flush()
            memStreamInp.Seek(0, SeekOrigin.Begin)

            Using kyring As TElPGPKeyring = m_sess.GetPvtKeyring()
                pgprdr.DecryptingKeys = kyring
                pgprdr.OutputStream = memStreamOut

                Try
                    pgprdr.DecryptAndVerify(memStreamInp, 0)

                Catch ex As Exception
                    ' Any library failure is wrapped, with the original kept as the inner
                    ' exception, so callers see a single message type.
                    Throw New Exception("Decryption failed", ex)
                End Try

                memStreamOut.Seek(0, SeekOrigin.Begin)
                decryptedText = memStreamOut.ToArray
                memStreamInp.Close()
                memStreamInp.Dispose()
                memStreamOut.Close()
                memStreamOut.Dispose()

            End Using
        End Using
        Return strngByt.GetString(decryptedText)
    End Function

End Class
