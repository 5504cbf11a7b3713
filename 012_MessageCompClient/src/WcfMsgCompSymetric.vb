Imports System.Text
Imports SBPGP
Imports SBPGPKeys
Imports System.IO
Imports MessageCompClient.WcfProxy

Public Class WcfMsgCompSymetric
    Implements IMessageCompWcf

    ''' <summary>
    ''' Host and port are kept so that ExecuteProcess can rebuild the proxy after an
    ''' EndpointNotFoundException has cleared it.
    ''' </summary>
    Private m_hostname As String
    Private m_port As Integer
    Private _UserId As Integer

    ''' <summary>
    ''' Holds the key material for one login. PublicKeyServer is fixed in Init. The client pair is
    ''' loaded or generated by Init. SymetricKey and SessionStr are filled in by DoLogin. The copy
    ''' constructor shares one Session object between instances.
    ''' </summary>
    Private Class Session
        Public PublicKeyClient As String
        Public PrivateKeyClient As String
        Public PublicKeyServer As String
        Public SymetricKey As String
        Public SessionStr As String

        ''' <summary>
        ''' Sets the server key, then tries the cached client key pair in client.crt. Any failure
        ''' while loading, including an expired file, deletes the file. If either key is still empty
        ''' afterwards, a new pair is generated and saved as valid for 60 days from now. For
        ''' example, a file saved 61 days ago throws "expired" in LoadCrt, is deleted, and is
        ''' replaced.
        ''' </summary>
        Public Sub Init()
            PublicKeyServer = "xo0EUjKyHgMEAKMKAltXS9s9Gs+91dM/uycz4hrweg6/wOFiwEYYtbhi2gERpuGp6NEdgvOHPrxYh2uSjOC3ZtbEWLSrXnvm9uR926J0Y717IXiIz/gQmX2me79TSehebCMtR7D6z5gU1f6KzDvDUIFK9uVGTL/Jhq9hrT1b3eC3oczni11vAIQnABEBAAHNCHVzZXJuYW1lwp8EEAMCABMCmQEFAlIysh8JEJocfPGRfUD5AAAAHAQAiuT9mng1P0OfFCijZ201aGiZfiMxucRgzDMc4dtLRdLKloTFzbezLLPG8ORV0oV092H4WdQTXmNBxbHbrvUw3Jg24yPfJxa83y6TzPmV6PomGDr7Cjb/gIF9f5mRTxediHzGomhWeHtDReQGBd0uGgUxqRFJZIF4QntLO4nF4mLOwE0EUjKyHxAEAJKKQ91rx+Bg2zKInBbpxRuBeLovRCEbeJ7V6w4lBaWDu1gTSndgZaJZf+issibfdywGwtL+YREFexeAC8Y8BM+an06zgIltBNU5LFV2tfv8s9N5tae3gCfLUbRpOi3cW0vmx8PX+/CGCX6Wu29TCGEdtII624v52RXmAt//M3P3AAMFA/4hW1PouXg6eZNofcYl8rGd//zOwYn6Pn7ekWvvyfLBYuBk/W2lJfnXm1UoKAEdAZ17osyvHQaisiVmmn9gyYf346fE9AJ8N3ZbU0sduAJQl1kr6PyFZrSTaizQ1cuX5onBjDcn0Na9Nm9P+vszMfolXyULZfrfJIg9sMATaS3X5cKcBBgDAgAQBQJSMrIfCRCaHHzxkX1A+QAANH8EAITjHPlbDA2K4+ktCfyEgLbN+aGaz1hjFIU+0y5o/B/HUu8419Vvqyp9g6FJ1fuwy+DE/AUEtKkNpK4nU4cvEjG159GISZAheyMPyxXHAN+yHd1Vuzs/Q5fIIZLjkX8ptZmnES/GSi9kTPOwzXcgBASqo2OO6guSAXuVhXCwmRKE"

            ' The cache lives in the current user's roaming application data folder, so each user
            ' keeps their own client key pair.
            Dim clientcrtFileName As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData + "\client.crt"
            If System.IO.File.Exists(clientcrtFileName) Then
                Try
                    LoadCrt(clientcrtFileName)
                Catch ex As Exception
                    System.IO.File.Delete(clientcrtFileName)
                End Try
            End If
            ' When the cached pair loaded successfully, nothing is saved, so the stored expiry
            ' date stays as first written and is not extended.
            If String.IsNullOrEmpty(Me.PrivateKeyClient) OrElse String.IsNullOrEmpty(Me.PublicKeyClient) Then
                CreateKeyPair(Me.PublicKeyClient, Me.PrivateKeyClient)
                SaveCrt(clientcrtFileName, DateAndTime.Now.AddDays(60))
            End If


        End Sub


        ''' <summary>
        ''' Same generation and base64 serialization as in the other client class. Both strings are
        ''' returned through the ByRef arguments.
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
        ''' Reads the XML cache. The validuntil text is parsed with DateTime.Parse under the current
        ''' culture, matching the culture-dependent valid.ToString in SaveCrt. A culture change, a
        ''' missing node or an expired date throws, and Init then deletes the file.
        ''' </summary>
        Private Sub LoadCrt(ByVal clientcrtFileName As String)

            Dim clientcrt As New System.Xml.XmlDocument()
            clientcrt.Load(clientcrtFileName)
            Dim valid As DateTime
            valid = DateTime.Parse(clientcrt.SelectSingleNode("/clientcrt/validuntil").InnerText)
            If DateAndTime.Now < valid Then
                Me.PrivateKeyClient = clientcrt.SelectSingleNode("/clientcrt/privatekey").InnerText
                Me.PublicKeyClient = clientcrt.SelectSingleNode("/clientcrt/publickey").InnerText
            Else
                Throw New Exception("expired")
            End If
        End Sub

        ''' <summary>
        ''' Writes a clientcrt root with validuntil, privatekey and publickey children.
        ''' XmlDocument.Save overwrites any existing file at that path.
        ''' </summary>
        Private Sub SaveCrt(ByVal clientcrtFileName As String, ByVal valid As DateTime)

            Dim clientcrt As New System.Xml.XmlDocument

            Dim areaNode As Xml.XmlNode = clientcrt.CreateNode(Xml.XmlNodeType.Element, "clientcrt", Nothing)

            Dim validNode As Xml.XmlNode = clientcrt.CreateNode(Xml.XmlNodeType.Element, "validuntil", Nothing)
            validNode.InnerText = valid.ToString
            areaNode.AppendChild(validNode)

            Dim privatekey As Xml.XmlNode = clientcrt.CreateNode(Xml.XmlNodeType.Element, "privatekey", Nothing)
            privatekey.InnerText = Me.PrivateKeyClient
            areaNode.AppendChild(privatekey)

            Dim publickey As Xml.XmlNode = clientcrt.CreateNode(Xml.XmlNodeType.Element, "publickey", Nothing)
            publickey.InnerText = Me.PublicKeyClient
            areaNode.AppendChild(publickey)

            clientcrt.AppendChild(areaNode)

            clientcrt.Save(clientcrtFileName)
        End Sub

    End Class

    ''' <summary>
    ''' Created by the constructor, or shared from the template instance; Init is not called until a
    ''' login procedure runs.
    ''' </summary>
    Private m_sess As Session
    Private m_proxyObj As WcfProxy.Itf
    Private typStr As String = "SrchObj"


    ''' <summary>
    ''' Unlike WcfMsgComp, construction makes no server calls and creates no keys. Key work is
    ''' deferred until the first login procedure.
    ''' </summary>
    Public Sub New(ByVal hostname As String, ByVal port As Integer)
        SetLicenceKey()
        m_hostname = hostname
        m_port = port
        m_proxyObj = WcfProxyCreator.CreateProxyObject(hostname, port)
        m_sess = New Session
    End Sub

    ''' <summary>
    ''' A new proxy is created, but m_sess is the same Session object as in the template. A login
    ''' through either instance therefore changes SymetricKey and SessionStr for both.
    ''' </summary>
    Public Sub New(ByVal template As WcfMsgCompSymetric)
        m_hostname = template.m_hostname
        m_port = template.m_port
        SetLicenceKey()
        m_proxyObj = WcfProxyCreator.CreateProxyObject(m_hostname, m_port)
        m_sess = template.m_sess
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
            Return _UserId
        End Get
        Set(ByVal value As Integer)
            _UserId = value
        End Set
    End Property

    Private Sub SetLicenceKey()
        SBUtils.__Global.SetLicenseKey("YOUR-SECUREBLACKBOX-LICENSE-KEY")
    End Sub

    ''' <summary>
    ''' Routes by procNo Mod 200. A remainder of 11 goes unencrypted, 131 goes through login, and
    ''' anything else needs an earlier login. For example, 211 is sent unencrypted, 331 logs in, and
    ''' 5 is an encrypted request. An unreachable endpoint clears the proxy and returns Nothing, so
    ''' callers must handle Nothing; the next call rebuilds the proxy.
    ''' </summary>
    Public Function ExecuteProcess(ByVal procNo As Integer, ByVal inXML As String) As MessageCompResponse Implements IMessageComp.ExecuteProcess
        Try
            If m_proxyObj Is Nothing Then m_proxyObj = WcfProxyCreator.CreateProxyObject(m_hostname, m_port)
            If IsPreLogin(procNo) Then
                Return DoRequestUnencrypted(procNo, inXML)
            ElseIf IsLogin(procNo) Then
                ' Init runs on every login, so the client key pair is reloaded or regenerated
                ' before DoLogin sends its public key.
                m_sess.Init()
                Return DoLogin(procNo, inXML)
            Else
                ' Login is detected only by PrivateKeyClient being set, which Init does before
                ' DoLogin contacts the server.
                If m_sess Is Nothing OrElse m_sess.PrivateKeyClient Is Nothing Then Throw New InvalidOperationException("You have to login first!")
                Return DoRequest(procNo, inXML)
            End If
        Catch ex As System.ServiceModel.EndpointNotFoundException
            m_proxyObj = Nothing
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Both the client public key and the request are compressed and then PGP-encrypted with the
    ''' fixed server public key. After the call, lsHdr holds the symmetric key encrypted for this
    ''' client, lsSess the session string, and reqStr the reply.
    ''' </summary>
    Private Function DoLogin(ByVal procNo As Integer, ByVal inXML As String) As MessageCompResponse
        Dim oUserStr As String = ""
        Dim origStr As String
        Dim llPrcs As Integer = 0
        Dim lsMsg As String
        Dim lsHdr As String = ""
        Dim lsSess As String = ""
        lsMsg = "SrchObj"
        lsSess = ""
        Dim inputStr As String = m_sess.PublicKeyClient
        inputStr = Compression.Compress(inputStr)
        inputStr = EncryptByKey(inputStr, m_sess.PublicKeyServer)
        Dim retCod As Integer

        Dim reqStr As String = inXML
        reqStr = Compression.Compress(reqStr)
        reqStr = EncryptByKey(reqStr, m_sess.PublicKeyServer)

        retCod = m_proxyObj.SymmSyncEncLogin(lsMsg, inputStr, reqStr, procNo, llPrcs, oUserStr, lsSess, lsHdr)

        ' Status 1 and any unlisted status continue to reply processing. Known negative codes
        ' throw CommunicationException, except -10, which throws SessionExpiredException.
        Select Case retCod

            Case 1
                ' Successful , continue with process

            Case 0
                Throw New CommunicationException("Communication error")

            Case -1
                Throw New CommunicationException(oUserStr)

            Case -2
                Throw New CommunicationException("procNo not found!")

            Case -3
                Throw New CommunicationException("Server request timeout. Request canceled.")

            Case -4
                Throw New CommunicationException("Encryption failure")

            Case -5
                If String.IsNullOrEmpty(oUserStr) Then
                    Throw New CommunicationException("Server currently not available!")
                Else
                    Throw New CommunicationException("Server currently not available! Message: " & oUserStr)
                End If

            Case -6
                Throw New CommunicationException("Invalid Login")

            Case -7
                Throw New CommunicationException("Not allowed to login. Too many floating Users active")

            Case -8
                Throw New CommunicationException("Login encryption failure")

            Case -10
                Throw New SessionExpiredException("Your Session was terminated or has expired. Please login again.")

            Case Else

        End Select

        ' The symmetric key arrives PGP-encrypted with the client public key and compressed. It is
        ' decrypted with the client secret key, decompressed, and stored for DoRequest's AES
        ' calls.
        If lsHdr IsNot Nothing Then
            lsHdr = DecryptByKey(lsHdr, m_sess.PrivateKeyClient)
            If lsHdr IsNot Nothing Then
                lsHdr = Compression.Decompress(lsHdr)
            End If
            m_sess.SymetricKey = lsHdr
        End If
        If lsSess IsNot Nothing Then
            m_sess.SessionStr = lsSess
        End If
        Dim retWcfMsg As New MessageCompResponse
        retWcfMsg.ReturnId = llPrcs
        ' The login reply is read back from reqStr and opened with the client secret key, the
        ' reverse of the server-key encryption used for the request.
        origStr = DecryptByKey(reqStr, m_sess.PrivateKeyClient)
        origStr = Compression.Decompress(origStr)
        retWcfMsg.ReturnStr = origStr
        Return retWcfMsg
    End Function

    ''' <summary>
    ''' Requests after login are compressed, AES-encrypted with the session's symmetric key, and
    ''' sent with SessionStr. On status -1 and -5, lsHdr carries the server's error text.
    ''' </summary>
    Private Function DoRequest(ByVal procNo As Integer, ByVal inXML As String) As MessageCompResponse
        Dim lsMsg As String = "SrchObj"
        Dim retCod As Integer
        Dim llPrcs As Integer = 0
        Dim lsHdr As String = ""
        Dim retWcfMsg As MessageCompResponse

        Dim reqStr As String = inXML
        reqStr = Compression.Compress(reqStr)
        reqStr = AES_Encrypt(reqStr, m_sess.SymetricKey)

        retCod = m_proxyObj.SymmSyncEncRequest(lsMsg, reqStr, procNo, llPrcs, _
                                            lsHdr, m_sess.SessionStr)

        Select Case retCod

            Case 1
                ' Successful , continue with process

            Case 0
                Throw New CommunicationException("Communication Error")

            Case -1
                Throw New CommunicationException(lsHdr)

            Case -2
                Throw New CommunicationException("Process not found")

            Case -3
                Throw New CommunicationException("Server request timeout. Request canceled.")

            Case -4
                Throw New CommunicationException("Encryption failure")

            Case -5
                If String.IsNullOrEmpty(lsHdr) Then
                    Throw New CommunicationException("Server currently not available!")
                Else
                    Throw New CommunicationException("Server currently not available! Message: " & lsHdr)
                End If

            Case -6
                Throw New CommunicationException("Invalid Login")

            Case -7
                Throw New CommunicationException("Not allowed to login. Too many floating Users active")

            Case -8
                Throw New CommunicationException("Login encryption failure")

            ' When a handler is registered and returns True, the original inXML is encrypted again
            ' with the current SymetricKey, which the handler may have replaced, and resent. There
            ' is no counter here, so each True from the handler leads to another attempt.
            Case -10
                If SessionExpiredException.SessionExpiredHandler IsNot Nothing Then
                    If Not SessionExpiredException.SessionExpiredHandler.HandleSessionExpired() Then
                        Throw New SessionExpiredException("Your Session was terminated. Please login again.")
                    Else
                        Return DoRequest(procNo, inXML)
                    End If
                Else
                    Throw New SessionExpiredException("Your Session was terminated. Please login again.")
                End If

            Case Else


        End Select


        retWcfMsg = New MessageCompResponse
        retWcfMsg.ReturnId = llPrcs
        ' AES_Decrypt returns an empty string for empty input, so an empty reply reaches
        ' Decompress without being decrypted.
        If reqStr IsNot Nothing Then
            reqStr = AES_Decrypt(reqStr, m_sess.SymetricKey)
            reqStr = Compression.Decompress(reqStr)
        End If
        retWcfMsg.ReturnStr = reqStr

        Return retWcfMsg
    End Function

    ''' <summary>
    ''' Derives a 32-byte AES key from the MD5 of pass, uses ECB mode with RijndaelManaged's default
    ''' padding, and returns base64. Empty or null input returns an empty string without encrypting,
    ''' which AES_Decrypt mirrors.
    ''' </summary>
    Public Shared Function AES_Encrypt(input As [String], pass As [String]) As [String]
        If String.IsNullOrEmpty(input) Then
            Return ""
        End If
        Dim AES As New System.Security.Cryptography.RijndaelManaged()
        Dim Hash_AES As New System.Security.Cryptography.MD5CryptoServiceProvider()
        Dim encrypted As [String] = ""
        Dim hash As Byte() = New Byte(31) {}
        Dim temp As Byte() = Hash_AES.ComputeHash(System.Text.ASCIIEncoding.ASCII.GetBytes(pass))
        Array.Copy(temp, 0, hash, 0, 16)
        ' The second copy starts at index 15, so hash(15) ends up holding temp(0) rather than
        ' temp(15), and hash(31) stays zero. AES_Decrypt must build the key in exactly the same
        ' way.
        Array.Copy(temp, 0, hash, 15, 16)
        AES.Key = hash
        AES.Mode = System.Security.Cryptography.CipherMode.ECB
        Dim DESEncrypter As System.Security.Cryptography.ICryptoTransform = AES.CreateEncryptor()
        ' ASCII encoding replaces any character above 127 with '?', so only 7-bit text survives
        ' the round trip.
        Dim Buffer As Byte() = System.Text.ASCIIEncoding.ASCII.GetBytes(input)
        encrypted = System.Convert.ToBase64String(DESEncrypter.TransformFinalBlock(Buffer, 0, Buffer.Length))
        Return encrypted
    End Function

    ''' <summary>
    ''' The exact inverse of AES_Encrypt. It must receive the same pass to derive the same key,
    ''' otherwise TransformFinalBlock fails on the padding or yields garbage.
    ''' </summary>
    Public Shared Function AES_Decrypt(input As [String], pass As [String]) As [String]
        If String.IsNullOrEmpty(input) Then
            Return ""
        End If
        Dim AES As New System.Security.Cryptography.RijndaelManaged()
        Dim Hash_AES As New System.Security.Cryptography.MD5CryptoServiceProvider()
        Dim decrypted As [String] = ""
        Dim hash As Byte() = New Byte(31) {}
        Dim temp As Byte() = Hash_AES.ComputeHash(System.Text.ASCIIEncoding.ASCII.GetBytes(pass))
        Array.Copy(temp, 0, hash, 0, 16)
        Array.Copy(temp, 0, hash, 15, 16)
        AES.Key = hash
        AES.Mode = System.Security.Cryptography.CipherMode.ECB
        Dim DESDecrypter As System.Security.Cryptography.ICryptoTransform = AES.CreateDecryptor()
        Dim Buffer As Byte() = System.Convert.FromBase64String(input)
        decrypted = System.Text.ASCIIEncoding.ASCII.GetString(DESDecrypter.TransformFinalBlock(Buffer, 0, Buffer.Length))
        Return decrypted
    End Function

    ''' <summary>
    ''' Uses the same PGP writer settings as WcfMsgComp.Encrypt, but the recipient key comes from
    ''' the pubKey argument (a base64 public key) rather than from session state. The result is
    ''' base64 of the binary PGP message.
    ''' </summary>
    Public Function EncryptByKey(ByVal input As String, ByVal pubKey As String) As String
        Dim encrText As Byte() 'cipher text
        Dim bfrByt As Byte()
        Dim strngByt As Text.Encoding = Text.Encoding.Default
        Dim encStrng As String = ""
        Dim pgpwrtr As New TElPGPWriter
        Dim inMemoryStream As New MemoryStream
        Dim outMemoryStream As New MemoryStream
        bfrByt = strngByt.GetBytes(input)
        inMemoryStream.Write(bfrByt, 0, bfrByt.Length)
        inMemoryStream.Flush()
        inMemoryStream.Seek(0, SeekOrigin.Begin)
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
        pgpwrtr.EncryptingKeys = Me.GetPubKeyring(pubKey)
        pgpwrtr.Encrypt(inMemoryStream, outMemoryStream, 0)
        outMemoryStream.Seek(0, SeekOrigin.Begin)
        encrText = outMemoryStream.ToArray
        inMemoryStream.Close()
        inMemoryStream.Dispose()
        outMemoryStream.Close()
        outMemoryStream.Dispose()
        encStrng = Convert.ToBase64String(encrText)   'encoded cipher text
        Return encStrng
    End Function

    ''' <summary>
    ''' The key argument is a base64 secret key. The reader is disposed in Finally even when
    ''' decryption throws, and library exceptions propagate unwrapped. The plaintext is decoded with
    ''' Encoding.Default, matching EncryptByKey.
    ''' </summary>
    Private Function DecryptByKey(ByVal input As String, ByVal key As String) As String
        Dim decryptedText As Byte()
        Dim returnStr As String = ""
        Dim strngByt As Text.Encoding = Text.Encoding.Default
        Dim bfrByt As Byte()
        Dim pgprdr As New TElPGPReader
        Dim outMemoryStream As New MemoryStream
        Dim inMemoryStream As New MemoryStream
        bfrByt = Convert.FromBase64String(input)
        inMemoryStream.Write(bfrByt, 0, bfrByt.Length)
        inMemoryStream.Flush()
        inMemoryStream.Seek(0, SeekOrigin.Begin)
        Using ring As TElPGPKeyring = GetNewPvtKeyring(key)
            Try
                pgprdr.DecryptingKeys = ring
                pgprdr.OutputStream = outMemoryStream
                pgprdr.DecryptAndVerify(inMemoryStream, 0)
            Finally
                pgprdr.Dispose()
            End Try
        End Using
        outMemoryStream.Seek(0, SeekOrigin.Begin)
        decryptedText = outMemoryStream.ToArray
        inMemoryStream.Close()
        inMemoryStream.Dispose()
        returnStr = strngByt.GetString(decryptedText)
        Return returnStr
    End Function

    ''' <summary>
    ''' Each call decodes pubKeyStr into a brand-new keyring holding that single public key.
    ''' </summary>
    Private Function GetPubKeyring(ByVal pubKeyStr As String) As TElPGPKeyring
        Dim memStreamRcvr As New MemoryStream
        Dim pubKeyRcvr As New TElPGPPublicKey
        Dim binBfr() As Byte

        binBfr = Convert.FromBase64String(pubKeyStr)
        GetPubKeyring = New TElPGPKeyring

        memStreamRcvr.Write(binBfr, 0, binBfr.Length)
        memStreamRcvr.Flush()
        memStreamRcvr.Seek(0, SeekOrigin.Begin)
        pubKeyRcvr.LoadFromStream(memStreamRcvr)
        GetPubKeyring.AddPublicKey(pubKeyRcvr)
        memStreamRcvr.Close()
        memStreamRcvr.Dispose()
    End Function

    ''' <summary>
    ''' Each call decodes privateKeyStr into a new keyring holding that single secret key.
    ''' DecryptByKey disposes it through Using.
    ''' </summary>
    Private Function GetNewPvtKeyring(ByVal privateKeyStr As String) As TElPGPKeyring
        Dim memStreamRcvr As New MemoryStream
        Dim pvtKeyRcvr As New TElPGPSecretKey
        Dim binBfr() As Byte
        binBfr = Convert.FromBase64String(privateKeyStr)
        GetNewPvtKeyring = New TElPGPKeyring
        memStreamRcvr.Write(binBfr, 0, binBfr.Length)
        memStreamRcvr.Flush()
        memStreamRcvr.Seek(0, SeekOrigin.Begin)
        pvtKeyRcvr.LoadFromStream(memStreamRcvr)
        GetNewPvtKeyring.AddSecretKey(pvtKeyRcvr)
        memStreamRcvr.Close()
        memStreamRcvr.Dispose()
    End Function

    ''' <summary>
    ''' Returns the session string stored by the last successful login, or Nothing if no login has
    ''' stored one.
    ''' </summary>
    Public Function GetSymmetricSessionString() As String Implements IMessageCompWcf.GetSymmetricSessionString
        Return m_sess.SessionStr
    End Function

    ''' <summary>
    ''' For example, 131, 331 and 531 all give a remainder of 131 and count as login. VB Mod keeps
    ''' the dividend's sign, so a negative procNo never matches.
    ''' </summary>
    Private Function IsLogin(ByVal procNo As Integer) As Boolean
        Dim p2ls As Integer = (procNo Mod 200)
        If p2ls = 131 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Sends inXML as-is with the current session string, which is Nothing before any login. The
    ''' reply is read back from reqStr. Unlike the other paths, a user message with status 1 does
    ''' not cause a failure.
    ''' </summary>
    Private Function DoRequestUnencrypted(ByVal procNo As Integer, ByVal inXML As String) As MessageCompResponse
        Dim llPrcs As Long
        Dim oUserStr As String = ""
        Dim retCod As Integer
        Dim oMesg As String = "SrchObj"

        Dim reqStr As String = inXML
        retCod = m_proxyObj.SyncRequest(oMesg, reqStr, procNo, llPrcs, oUserStr, m_sess.SessionStr)

        If retCod <> 1 Then
            Select Case retCod
                Case -3
                    Throw New CommunicationException("Request timed out")
                Case 0
                    Throw New CommunicationException("Request error: " & oUserStr)
                Case -5
                    Throw New CommunicationException("Server currently not available")
                Case Else
                    ' Any status not listed above, including -2, throws with an empty message.
                    Throw New CommunicationException("")
            End Select
        End If

        Dim retMsgCmp As New MessageCompResponse
        retMsgCmp.ReturnId = llPrcs
        retMsgCmp.ReturnStr = reqStr
        Return retMsgCmp
    End Function

    ''' <summary>
    ''' For example, 11 and 211 match. -189 Mod 200 is -189, so negative numbers fall through to
    ''' DoRequest.
    ''' </summary>
    Private Function IsPreLogin(ByVal procNo As Integer) As Boolean
        Dim p2ls As Integer = (procNo Mod 200)
        If p2ls = 11 Then Return True
        Return False
    End Function

End Class
