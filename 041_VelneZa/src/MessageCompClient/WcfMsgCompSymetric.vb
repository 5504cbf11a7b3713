Imports System.Security.Cryptography
Imports System.ServiceModel

Namespace MessageCompClient
Public Class WcfMsgCompSymetric
    Implements IMessageCompWcf

    ''' <summary>
    ''' Selects the binding passed to WcfProxyCreator.CreateProxyObject. It is used both in the
    ''' constructor and when ExecuteProcess2 rebuilds a dropped proxy.
    ''' </summary>
    Protected m_bWsHttpBinding As Boolean
    ''' <summary>
    ''' Send timeout given to the proxy factory. ExecuteProcess forwards it to ExecuteProcess2,
    ''' which uses it only when the proxy has to be recreated.
    ''' </summary>
    Protected m_nSendTimeOut As Integer

    ''' <summary>
    ''' Contains the Return State of the last SymetricEncrypted Request
    ''' </summary>
    ''' <remarks></remarks>
    Protected _syncEncRequestReturn As Integer
    Private m_hostname As String
    Private m_port As Integer
    Private _UserId As Integer

    ''' <summary>
    ''' Holds the client key pair, the server public key, the symmetric key and the session string.
    ''' All request paths share it, and only the login path fills it.
    ''' </summary>
    Private m_sess As Session
    ''' <summary>
    ''' Set to Nothing after an EndpointNotFoundException so the next ExecuteProcess2 call builds a
    ''' new proxy.
    ''' </summary>
    Private m_proxyObj As WcfProxy.Itf

    ''' <summary>
    ''' Type string sent as the first argument of every proxy call in this class. DoRequest declares
    ''' its own local with the same value.
    ''' </summary>
    Private typStr As String = "SrchObj"

    ''' <summary>
    ''' Builds the proxy right away and creates an empty Session. No keys exist until the first
    ''' login request runs Session.Init, so a normal request made before that fails in
    ''' ExecuteProcess2.
    ''' </summary>
    Public Sub New(ByVal hostname As String, ByVal port As Integer, ByVal bWsHttpBinding As Boolean, ByVal nSendTimeOut As Integer)

        SetLicenceKey()
        m_hostname = hostname
        m_port = port
        m_bWsHttpBinding = bWsHttpBinding
        m_nSendTimeOut = nSendTimeOut
        m_proxyObj = WcfProxyCreator.CreateProxyObject(hostname, port, m_bWsHttpBinding, nSendTimeOut)
        m_sess = New Session

    End Sub

    Public ReadOnly Property HostName As String
        Get
            Return m_hostname
        End Get
    End Property

    Public ReadOnly Property Port As Integer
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

    ''' <summary>
    ''' Reflects the status code DoLogin stored from the last encrypted login. Because it is
    ''' writable, callers can reset it.
    ''' </summary>
    Public Property RequestReturnState As Integer Implements IMessageComp.RequestReturnState
        Get
            Return _syncEncRequestReturn
        End Get
        Set(ByVal value As Integer)
            _syncEncRequestReturn = value
        End Set
    End Property

    Private Sub SetLicenceKey()
        SBUtils.__Global.SetLicenseKey("YOUR_SECUREBLACKBOX_LICENSE_KEY")
    End Sub

    ''' <summary>
    ''' Sends each request down one of three paths, in this order. IsPreLogin numbers go out
    ''' unencrypted. IsLogin numbers reinitialise the session keys and log in. Every other number
    ''' needs a client private key from an earlier login and uses the symmetric channel.
    ''' </summary>
    Private Function ExecuteProcess2(ByVal procNo As Integer, ByVal inXML As String, ByVal nSendTimeOut As Integer) As MessageCompResponse
        Try

            ' A proxy cleared by an earlier endpoint failure is recreated here with the timeout
            ' passed in.
            If m_proxyObj Is Nothing Then
                m_proxyObj = WcfProxyCreator.CreateProxyObject(m_hostname, m_port, m_bWsHttpBinding, nSendTimeOut)
            End If

            If (IsPreLogin(procNo)) Then
                Return DoRequestUnencrypted(procNo, inXML)
            ElseIf (IsLogin(procNo)) Then
                ' Init must run before DoLogin, because DoLogin reads PublicKeyClient,
                ' PrivateKeyClient and PublicKeyServer from the session.
                m_sess.Init()
                Return DoLogin(procNo, inXML)
            Else
                ' PrivateKeyClient is set only by Session.Init. Without a prior login, the request
                ' is refused before anything goes to the server.
                If m_sess Is Nothing OrElse m_sess.PrivateKeyClient Is Nothing Then Throw New System.InvalidOperationException("You have to login first!")
                Return Me.DoRequest(procNo, inXML)
            End If
        Catch eer As System.ServiceModel.EndpointNotFoundException
            ' Clearing the proxy forces a rebuild on the next call. Callers get Nothing instead of
            ' an exception when the endpoint is unreachable, so they must check for it.
            m_proxyObj = Nothing
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Public entry point. It always passes the timeout supplied at construction.
    ''' </summary>
    Public Function ExecuteProcess(ByVal procNo As Integer, ByVal inXML As String) As MessageCompResponse Implements IMessageComp.ExecuteProcess
        Return ExecuteProcess2(procNo, inXML, m_nSendTimeOut)
    End Function

    ''' <summary>
    ''' Runs the asymmetric login. The client public key and the request are each compressed and
    ''' then PGP-encrypted to the server key. The server answers with a status, a session string and
    ''' a symmetric key encrypted to the client key, and later requests use that symmetric key.
    ''' </summary>
    Private Function DoLogin(ByVal procNo As Integer, ByVal inXML As String) As MessageCompResponse
        Dim symetricKey As String = String.Empty
        Dim sessionStr As String = String.Empty

        Dim _pubKeyClient As String = m_sess.PublicKeyClient
        _pubKeyClient = Compression.Compress(_pubKeyClient)
        _pubKeyClient = EncryptByKey(_pubKeyClient, m_sess.PublicKeyServer)

        Dim _inXml As String = Compression.Compress(inXML)
        _inXml = EncryptByKey(_inXml, m_sess.PublicKeyServer)

        Dim nIntRet As Integer = 0
        Dim szRetStr As String = ""
        Dim outXML As String
        ' Unlike DoRequest, this stores the status in the field, so RequestReturnState shows the
        ' login result.
        _syncEncRequestReturn = m_proxyObj.SymmSyncEncLogin(typStr, _pubKeyClient, _inXml, procNo, nIntRet, szRetStr, sessionStr, symetricKey)

        ' Status 1 falls through to decode the reply. Every other listed code throws. A code that
        ' is not listed also falls through and is decoded as if it had succeeded.
        Select Case _syncEncRequestReturn
            Case 1 'OK
            Case 0
                Throw New CommunicationException("Communication error")
            Case -1
                Throw New CommunicationException(szRetStr)
            Case -2
                Throw New CommunicationException("procNo not found!")
            Case -3 'Server request timeout. Request canceled.
                Throw New CommunicationException("Server request timeout. Request canceled.")
            Case -4
                Throw New CommunicationException("Encryption failure")
            Case -5
                ' Adds the server message text only when the server sent one.
                If String.IsNullOrEmpty(szRetStr) Then
                    Throw New CommunicationException("Server currently not available!")
                Else
                    Throw New CommunicationException("Server currently not available! Message: " & szRetStr)
                End If
            Case -6
                Throw New CommunicationException("Invalid Login")
            Case -7
                Throw New CommunicationException("Not allowed to login. Too many floating Users active")
            Case -8
                Throw New CommunicationException("Login encryption failure")
            Case -10 'SessionExpiredExceptionServer
                Throw New SessionExpiredException("Your Session was terminated or has expired. Please login again.")
        End Select

        ' The key arrives PGP-encrypted to the client public key sent above. It is decrypted with
        ' the matching private key and then decompressed, the reverse of the order used on the way
        ' out.
        If (symetricKey IsNot Nothing) Then
            symetricKey = DecryptByKey(symetricKey, m_sess.PrivateKeyClient)
            If (symetricKey IsNot Nothing) Then
                symetricKey = Compression.Decompress(symetricKey)
            End If
            m_sess.SymetricKey = symetricKey
        End If

        ' A Nothing session string leaves any previous value in place.
        If (sessionStr IsNot Nothing) Then
            m_sess.SessionStr = sessionStr
        End If

        Dim ret As New MessageCompResponse
        ret.ReturnId = nIntRet
        ' The reply is read from _inXml after the call and undergoes the same
        ' decrypt-then-decompress sequence as the symmetric key.
        outXML = DecryptByKey(_inXml, m_sess.PrivateKeyClient)
        outXML = Compression.Decompress(outXML)
        ret.ReturnStr = outXML
        Return ret

    End Function

    ''' <summary>
    ''' Sends a request over the symmetric channel. The body is compressed, then AES-encrypted with
    ''' the session's symmetric key, and the reply is decrypted and decompressed the same way. This
    ''' relies on DoLogin having set SymetricKey and SessionStr.
    ''' </summary>
    Private Function DoRequest(ByVal procNo As Integer, ByVal inXML As String) As MessageCompResponse
        Dim typStr = "SrchObj"
        Dim _inXml As String = Compression.Compress(inXML)
        _inXml = AES_Encrypt(_inXml, m_sess.SymetricKey)
        Dim nIntRet As Integer = 0
        Dim szRetStr As String = ""
        Dim startTime As Date = Now()
        ' This local shadows the class field, so the status of a normal request is not exposed
        ' through RequestReturnState.
        Dim _syncEncRequestReturn As Integer = m_proxyObj.SymmSyncEncRequest(typStr, _inXml, procNo, nIntRet, szRetStr, m_sess.SessionStr)
        Dim endTime As Date = Now()
        Dim duration As Long = DateDiff(DateInterval.Second, startTime, endTime)
        Select Case _syncEncRequestReturn
            Case 1 'OK
            Case 0
                Throw New CommunicationException("Communication Error")
            Case -1
                Throw New CommunicationException(szRetStr)
            Case -2
                Throw New CommunicationException("Process not found")
            Case -3 'Server request timeout. Request canceled.
                Throw New CommunicationException("Server request timeout. Request canceled.")
            Case -4
                Throw New CommunicationException("Encryption failure")
            Case -5
                If String.IsNullOrEmpty(szRetStr) Then
                    Throw New CommunicationException("Server currently not available!")
                Else
                    Throw New CommunicationException("Server currently not available! Message: " & szRetStr)
                End If
            Case -6
                Throw New CommunicationException("Invalid Login")
            Case -7
                Throw New CommunicationException("Not allowed to login. Too many floating Users active")
            Case -8
                Throw New CommunicationException("Login encryption failure")
            Case -10 'SessionExpiredExceptionServer
                ' A logout on an already expired session does not throw. It returns ReturnId -3
                ' with an empty string, so callers can treat it as done.
                If (procNo = ServerObject.Type.SBOLogout) Then
                    Dim ret10 As New MessageCompResponse
                    ret10.ReturnId = -3
                    ret10.ReturnStr = ""
                    Return ret10
                End If

                ' If a registered handler reports the session was re-established, the same request
                ' is sent again through a recursive call. Another -10 comes back into this branch.
                If (SessionExpiredException.SessionExpiredHandler IsNot Nothing) Then
                    If (SessionExpiredException.SessionExpiredHandler.HandleSessionExpired = True) Then
                        Return DoRequest(procNo, inXML)
                    End If
                End If
                Throw New SessionExpiredException("Your Session was terminated. Please login again.")
        End Select

        Dim ret As New MessageCompResponse
        ret.ReturnId = nIntRet
        ' The reply comes from _inXml after the call. AES_Decrypt returns an empty string for
        ' empty input, so an empty reply stays empty.
        Dim retstr As String = _inXml
        If (retstr IsNot Nothing) Then
            retstr = AES_Decrypt(retstr, m_sess.SymetricKey)
            retstr = Compression.Decompress(retstr)
        End If
        ret.ReturnStr = retstr
        Return ret
    End Function

    ''' <summary>
    ''' Encrypts with AES, using a key derived from the MD5 of the ASCII bytes of pass. The result
    ''' is Base64. Null or empty input gives an empty string without touching the cipher. ASCII
    ''' encoding replaces any non-ASCII character with '?', so both sides must agree on ASCII text.
    ''' </summary>
    Public Shared Function AES_Encrypt(ByVal input As String, ByVal pass As String) As String
        If String.IsNullOrEmpty(input) Then Return ""
        Dim AES As New RijndaelManaged
        Dim Hash_AES As New MD5CryptoServiceProvider
        Dim encrypted As String = ""
        Dim hash(31) As Byte
        Dim temp As Byte() = Hash_AES.ComputeHash(System.Text.ASCIIEncoding.ASCII.GetBytes(pass))
        Array.Copy(temp, 0, hash, 0, 16)
        ' The second copy overlaps the first at index 15. Bytes 0 to 14 hold digest bytes 0 to 14,
        ' bytes 15 to 30 hold the whole digest, and byte 31 stays zero. The result is a 32-byte
        ' key. AES_Decrypt must build the key identically or decryption fails.
        Array.Copy(temp, 0, hash, 15, 16)
        AES.Key = hash
        ' ECB mode uses no IV, so the key alone decides the output. Identical plaintext blocks
        ' give identical ciphertext blocks.
        AES.Mode = CipherMode.ECB
        Dim DESEncrypter As ICryptoTransform = AES.CreateEncryptor
        Dim Buffer As Byte() = System.Text.ASCIIEncoding.ASCII.GetBytes(input)
        encrypted = Convert.ToBase64String(DESEncrypter.TransformFinalBlock(Buffer, 0, Buffer.Length))
        Return encrypted
    End Function

    ''' <summary>
    ''' Reverses AES_Encrypt with the same key derivation and mode. The input must be valid Base64
    ''' produced with the same pass, otherwise FromBase64String or the padding check throws.
    ''' </summary>
    Public Shared Function AES_Decrypt(ByVal input As String, ByVal pass As String) As String
        If String.IsNullOrEmpty(input) Then Return ""
        Dim AES As New System.Security.Cryptography.RijndaelManaged
        Dim Hash_AES As New System.Security.Cryptography.MD5CryptoServiceProvider
        Dim decrypted As String = ""
        Dim hash(31) As Byte
        Dim temp As Byte() = Hash_AES.ComputeHash(System.Text.ASCIIEncoding.ASCII.GetBytes(pass))
        Array.Copy(temp, 0, hash, 0, 16)
        Array.Copy(temp, 0, hash, 15, 16)
        AES.Key = hash
        AES.Mode = System.Security.Cryptography.CipherMode.ECB
        Dim DESDecrypter As System.Security.Cryptography.ICryptoTransform = AES.CreateDecryptor
        Dim Buffer As Byte() = Convert.FromBase64String(input)
        decrypted = System.Text.ASCIIEncoding.ASCII.GetString(DESDecrypter.TransformFinalBlock(Buffer, 0, Buffer.Length))
        Return decrypted
    End Function

    ''' <summary>
    ''' Encrypts text with OpenPGP to the single public key decoded from pubKey. The text is read as
    ''' bytes in the system default encoding, and the binary PGP output is returned as Base64.
    ''' DecryptByKey uses the same default encoding, so a round trip on one machine gives back the
    ''' original text.
    ''' </summary>
    Public Function EncryptByKey(ByVal input As String, ByVal pubKey As String) As String
        Dim encoding As System.Text.Encoding = System.Text.Encoding.Default
        Dim writer As SBPGP.TElPGPWriter = New SBPGP.TElPGPWriter()

        Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream()
        Dim stream2 As System.IO.MemoryStream = New System.IO.MemoryStream()

        Dim buffer1 As Byte()
        buffer1 = encoding.GetBytes(input)
        stream.Write(buffer1, 0, buffer1.Length)
        stream.Flush()
        stream.Seek(0, System.IO.SeekOrigin.Begin)

        writer.Armor = False
        writer.ArmorHeaders.Clear()

        writer.ArmorHeaders.Add("Version: EldoS OpenPGPBlackbox (.NET edition)")

        writer.ArmorBoundary = "PGP MESSAGE"
        writer.Compress = False
        ' Public-key encryption with no passphrase. Only the holder of the matching secret key can
        ' read the output.
        writer.EncryptionType = SBPGP.TSBPGPEncryptionType.etPublicKey
        writer.Protection = SBPGPConstants.TSBPGPProtectionType.ptLow
        writer.Passphrases.Clear()
        writer.SymmetricKeyAlgorithm = 3
        writer.Timestamp = DateTime.Now
        writer.UseNewFeatures = False
        writer.UseOldPackets = False
        ' The keyring from GetPubKeyring holds exactly one key, so the message is encrypted to
        ' that recipient alone.
        writer.EncryptingKeys = GetPubKeyring(pubKey)
        writer.Encrypt(stream, stream2, 0)

        stream2.Seek(0, System.IO.SeekOrigin.Begin)
        Dim output As Byte() = stream2.ToArray
        stream.Close()
        stream.Dispose()
        stream2.Close()
        stream2.Dispose()

        ' Base64 keeps the binary packet safe to pass as a string through the proxy.
        Return Convert.ToBase64String(output)
    End Function
    ''' <summary>
    ''' Decodes Base64 input and runs the PGP reader with a keyring holding the one secret key from
    ''' key. The decrypted bytes are returned as text in the system default encoding. Bad Base64, a
    ''' wrong key or corrupt data make the library call throw to the caller.
    ''' </summary>
    Private Function DecryptByKey(ByVal input As String, ByVal key As String) As String

        Dim encoding As System.Text.Encoding = System.Text.Encoding.Default
        Dim reader As SBPGP.TElPGPReader = New SBPGP.TElPGPReader()

        Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream()
        Dim stream2 As System.IO.MemoryStream = New System.IO.MemoryStream()

        Dim buffer1 As Byte()
        buffer1 = Convert.FromBase64String(input)
        Dim strInput As String = ""

        stream2.Write(buffer1, 0, buffer1.Length)
        stream2.Flush()
        stream2.Seek(0, System.IO.SeekOrigin.Begin)

        ' The Using block disposes the keyring, and the Finally disposes the reader even when
        ' decryption throws.
        Using ring As SBPGPKeys.TElPGPKeyring = GetNewPvtKeyring(key)
            Try
                reader.DecryptingKeys = ring
                reader.OutputStream = stream
                reader.DecryptAndVerify(stream2, 0)
            Finally
                reader.Dispose()
            End Try
        End Using

        stream.Seek(0, System.IO.SeekOrigin.Begin)

        Dim output As Byte() = stream.ToArray
        stream2.Close()
        stream2.Dispose()

        strInput = encoding.GetString(output)
        Return strInput
    End Function

    ''' <summary>
    ''' Turns a Base64-encoded PGP public key into a new keyring holding only that key. The caller
    ''' owns the returned ring.
    ''' </summary>
    Private Function GetPubKeyring(ByVal pubKeyStr As String) As SBPGPKeys.TElPGPKeyring
        Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream()
        Dim pubkeyCrtPGP As Byte()
        pubkeyCrtPGP = Convert.FromBase64String(pubKeyStr)

        Dim pubkey As SBPGPKeys.TElPGPPublicKey = New SBPGPKeys.TElPGPPublicKey()
        Dim ring1 As SBPGPKeys.TElPGPKeyring = New SBPGPKeys.TElPGPKeyring()
        stream.Write(pubkeyCrtPGP, 0, pubkeyCrtPGP.Length)
        stream.Flush()
        stream.Seek(0, System.IO.SeekOrigin.Begin)
        pubkey.LoadFromStream(stream)
        ring1.AddPublicKey(pubkey)

        stream.Close()
        stream.Dispose()

        Return ring1
    End Function

    ''' <summary>
    ''' Same as GetPubKeyring but loads a secret key. DecryptByKey disposes the returned ring.
    ''' </summary>
    Private Function GetNewPvtKeyring(ByVal privateKeyStr As String) As SBPGPKeys.TElPGPKeyring
        Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream()
        Dim pvtkeyCrtPGP As Byte()
        pvtkeyCrtPGP = Convert.FromBase64String(privateKeyStr)

        Dim pvtkey As SBPGPKeys.TElPGPSecretKey = New SBPGPKeys.TElPGPSecretKey()
        Dim ring1 As SBPGPKeys.TElPGPKeyring = New SBPGPKeys.TElPGPKeyring()
        stream.Write(pvtkeyCrtPGP, 0, pvtkeyCrtPGP.Length)
        stream.Flush()
        stream.Seek(0, System.IO.SeekOrigin.Begin)
        pvtkey.LoadFromStream(stream)
        ring1.AddSecretKey(pvtkey)

        stream.Close()
        stream.Dispose()

        Return ring1
    End Function
    ''' <summary>
    ''' Returns the session string from the last login, or Nothing if no login has run.
    ''' </summary>
    Public Function GetSymmetricSessionString() As String Implements IMessageCompWcf.GetSymmetricSessionString
        Return m_sess.SessionStr
    End Function

    ''' <summary>
    ''' Per-client key material shared by the login and request paths. Fields persist across
    ''' repeated Init calls on the same instance.
    ''' </summary>
    Private Class Session
        Public PublicKeyClient As String
        Public PrivateKeyClient As String
        Public PublicKeyServer As String

        Public SymetricKey As String
        Public SessionStr As String

        ''' <summary>
        ''' Sets the fixed server key, then loads the client key pair from the per-user file. If the
        ''' file is unreadable or expired, it is deleted. A new pair is generated only when no pair
        ''' is held in memory. Because the fields survive between logins, a pair loaded earlier
        ''' stays in use even after its file expires.
        ''' </summary>
        Public Sub Init()

            PublicKeyServer = "xo0EUjKyHgMEAKMKAltXS9s9Gs+91dM/uycz4hrweg6/wOFiwEYYtbhi2gERpuGp6NEdgvOHPrxYh2uSjOC3ZtbEWLSrXnvm9uR926J0Y717IXiIz/gQmX2me79TSehebCMtR7D6z5gU1f6KzDvDUIFK9uVGTL/Jhq9hrT1b3eC3oczni11vAIQnABEBAAHNCHVzZXJuYW1lwp8EEAMCABMCmQEFAlIysh8JEJocfPGRfUD5AAAAHAQAiuT9mng1P0OfFCijZ201aGiZfiMxucRgzDMc4dtLRdLKloTFzbezLLPG8ORV0oV092H4WdQTXmNBxbHbrvUw3Jg24yPfJxa83y6TzPmV6PomGDr7Cjb/gIF9f5mRTxediHzGomhWeHtDReQGBd0uGgUxqRFJZIF4QntLO4nF4mLOwE0EUjKyHxAEAJKKQ91rx+Bg2zKInBbpxRuBeLovRCEbeJ7V6w4lBaWDu1gTSndgZaJZf+issibfdywGwtL+YREFexeAC8Y8BM+an06zgIltBNU5LFV2tfv8s9N5tae3gCfLUbRpOi3cW0vmx8PX+/CGCX6Wu29TCGEdtII624v52RXmAt//M3P3AAMFA/4hW1PouXg6eZNofcYl8rGd//zOwYn6Pn7ekWvvyfLBYuBk/W2lJfnXm1UoKAEdAZ17osyvHQaisiVmmn9gyYf346fE9AJ8N3ZbU0sduAJQl1kr6PyFZrSTaizQ1cuX5onBjDcn0Na9Nm9P+vszMfolXyULZfrfJIg9sMATaS3X5cKcBBgDAgAQBQJSMrIfCRCaHHzxkX1A+QAANH8EAITjHPlbDA2K4+ktCfyEgLbN+aGaz1hjFIU+0y5o/B/HUu8419Vvqyp9g6FJ1fuwy+DE/AUEtKkNpK4nU4cvEjG159GISZAheyMPyxXHAN+yHd1Vuzs/Q5fIIZLjkX8ptZmnES/GSi9kTPOwzXcgBASqo2OO6guSAXuVhXCwmRKE"
            ' The cache file sits in the current user's application data folder, so each Windows
            ' user has a separate client key pair.
            Dim sessionPathServer As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\client.crt"
            If (System.IO.File.Exists(sessionPathServer)) Then
                Try
                    LoadCrt(sessionPathServer)
                Catch ex As Exception
                    ' Any load failure deletes the file, including the "expired" exception thrown
                    ' by LoadCrt. This lets a fresh pair be written below.
                    System.IO.File.Delete(sessionPathServer)
                End Try

            End If

            If (String.IsNullOrEmpty(PrivateKeyClient) OrElse String.IsNullOrEmpty(PublicKeyClient)) Then
                CreateKeyPair(PublicKeyClient, PrivateKeyClient)
                ' A new pair is valid for 60 days from now. LoadCrt rejects it after that date.
                SaveCrt(sessionPathServer, Now.AddDays(60))
            End If

        End Sub

        ''' <summary>
        ''' Generates a PGP secret key and returns both the secret key and its public part as Base64
        ''' strings through the ByRef arguments. Both come from the same generated key, so they
        ''' always match.
        ''' </summary>
        Public Sub CreateKeyPair(ByRef pubKeyStrng As String, ByRef pvtKeyStrng As String)

            Dim pvtKey As SBPGPKeys.TElPGPSecretKey = New SBPGPKeys.TElPGPSecretKey()
            pvtKey.Generate("", 2048, 3, 2048, 16, "username", 0)


            Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream()
            pvtKey.SaveToStream(stream, False)
            stream.Seek(0, System.IO.SeekOrigin.Begin)

            Dim pvtkeyCrtPGP As Byte() = stream.ToArray
            pvtKeyStrng = Convert.ToBase64String(pvtkeyCrtPGP)
            stream.Close()
            stream.Dispose()
            pvtkeyCrtPGP = Nothing


            Dim stream2 As System.IO.MemoryStream = New System.IO.MemoryStream()
            ' The public part is taken from the same secret key object before that object is
            ' disposed.
            pvtKey.PublicKey.SaveToStream(stream2, False)

            stream2.Seek(0, System.IO.SeekOrigin.Begin)
            Dim pubkeyCrtPGP As Byte() = stream2.ToArray
            pubKeyStrng = Convert.ToBase64String(pubkeyCrtPGP)
            stream2.Close()
            stream2.Dispose()
            pvtKey.Dispose()

        End Sub
        ''' <summary>
        ''' Reads the XML written by SaveCrt. A missing node or an unparsable date throws. An
        ''' expired date throws deliberately so Init can delete the file.
        ''' </summary>
        Private Sub LoadCrt(ByVal clientcrtFileName As String)
            Dim crtDoc As System.Xml.XmlDocument = New System.Xml.XmlDocument
            crtDoc.Load(clientcrtFileName)
            ' The date is parsed with the current culture, matching valid.ToString in SaveCrt. A
            ' file written under another culture setting may fail to parse.
            Dim valid As Date = Date.Parse(crtDoc.SelectSingleNode("/clientcrt/validuntil").InnerText)

            If (Now < valid) Then 'not expired
                PrivateKeyClient = crtDoc.SelectSingleNode("/clientcrt/privatekey").InnerText
                PublicKeyClient = crtDoc.SelectSingleNode("/clientcrt/publickey").InnerText
            Else
                Throw New Exception("expired")
            End If
        End Sub

        ''' <summary>
        ''' Writes the validity date and both keys as child elements of a single clientcrt root, the
        ''' layout LoadCrt expects. Any existing file is overwritten.
        ''' </summary>
        Private Sub SaveCrt(ByVal clientcrtFileName As String, ByVal valid As Date)
            Dim xml As System.Xml.XmlDocument = New System.Xml.XmlDocument

            Dim clientnode As System.Xml.XmlNode = xml.CreateNode(System.Xml.XmlNodeType.Element, "clientcrt", Nothing)
            Dim validnode As System.Xml.XmlNode = xml.CreateNode(System.Xml.XmlNodeType.Element, "validuntil", Nothing)
            validnode.InnerText = valid.ToString
            clientnode.AppendChild(validnode)

            Dim pvtkeynode As System.Xml.XmlNode = xml.CreateNode(System.Xml.XmlNodeType.Element, "privatekey", Nothing)
            pvtkeynode.InnerText = PrivateKeyClient
            clientnode.AppendChild(pvtkeynode)

            Dim pubkeynode As System.Xml.XmlNode = xml.CreateNode(System.Xml.XmlNodeType.Element, "publickey", Nothing)
            pubkeynode.InnerText = PublicKeyClient
            clientnode.AppendChild(pubkeynode)

            xml.AppendChild(clientnode)
            xml.Save(clientcrtFileName)
        End Sub


    End Class

    ''' <summary>
    ''' Do I have to login to the server ?
    ''' </summary>
    ''' <param name="procNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsLogin(ByVal procNo As Integer) As Boolean
        ' Only the last two digits within each block of 200 matter. For example, 204 Mod 200 = 4
        ' and 409 Mod 200 = 9, so both are logins. A negative procNo keeps its sign under Mod and
        ' never matches.
        Select Case procNo Mod 200
            Case 4, 9 '204, 209
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Sends the request without compression or encryption. It includes the current session string,
    ''' which is Nothing before the first login.
    ''' </summary>
    Private Function DoRequestUnencrypted(ByVal procNo As Integer, ByVal inXML As String) As MessageCompResponse
        Dim _inXml As String = inXML
        Dim nIntRet As Long = 0
        Dim szRetStr As String = ""
        Dim _syncEncRequestReturn = m_proxyObj.SyncRequest(typStr, _inXml, procNo, nIntRet, szRetStr, m_sess.SessionStr)
        ' The reply is read from _inXml after the call. Any status not listed here throws with an
        ' empty message.
        If _syncEncRequestReturn = 1 Then 'OK
            Dim r As New MessageCompResponse
            r.ReturnId = nIntRet
            r.ReturnStr = _inXml
            Return r
        ElseIf _syncEncRequestReturn = -5 Then
            Throw New CommunicationException("Server currently not available")
        ElseIf _syncEncRequestReturn = -3 Then
            Throw New CommunicationException("Request timed out")
        ElseIf _syncEncRequestReturn = 0 Then
            Throw New CommunicationException("Request error: " & szRetStr)
        Else
            Throw New CommunicationException("")
        End If
    End Function

    ''' <summary>
    ''' Numbers whose remainder mod 200 is 11 bypass login. For example, 211 and 411 both qualify.
    ''' ExecuteProcess2 checks this before IsLogin.
    ''' </summary>
    Private Function IsPreLogin(ByVal procNo As Integer) As Boolean
        Return procNo Mod 200 = 11
    End Function

End Class
End Namespace
