Imports System.ServiceModel
Imports VelneZa.WcfProxy
Imports System.Xml
Imports System.IO
Imports System.Text

Namespace MessageCompClient
    ''' <summary>
    ''' Client side of an encrypted request channel. ExecuteProcess compresses the request and
    ''' PGP-encrypts it with the server's public key. It sends that together with this instance's
    ''' own public key, encoded the same way, and the session string. It then maps the returned
    ''' status to an exception or a ReturnId, and builds the result text by decrypting with the
    ''' matching private key and decompressing. Key material is kept as Base64 strings between
    ''' calls.
    ''' </summary>
    Public Class WcfUserServerMsgComp_Unused
        Implements IMessageCompWcf

        Protected _syncEncRequestReturn As Integer
        Private _UserId As Integer
        Public Property UserId As Integer Implements IMessageCompWcf.UserId
            Get
                Return Me._UserId
            End Get
            Set(value As Integer)
                Me._UserId = value
            End Set
        End Property
        ''' <summary>
        ''' Kept as Int64; the UserId property holds a narrowed Int32 copy made in the constructor.
        ''' </summary>
        Private _usrId As Int64 = 0
        Private _pubKeyUserServer As String
        Private _userServerAddr As String
        Private _proxyObj As WcfProxy.UserServerItf
        ''' <summary>
        ''' The key pair starts empty and is created on the first ExecuteProcess call, then reused
        ''' for every later call on this instance, so the public half sent with requests stays the
        ''' same.
        ''' </summary>
        Private _myPvtKey As String
        Private _myPubKey As String

#Region "Accessors"
        Private _symmetricSessionString As String
        Private _nSendTimeOut As Integer

#End Region
        ''' <summary>
        ''' Returns the status of the latest request. ExecuteProcess stores it before checking it,
        ''' so after a thrown error it still holds the failing code, such as -6.
        ''' </summary>
        Public Property RequestReturnState As Integer Implements IMessageComp.RequestReturnState
            Get
                Return Me._syncEncRequestReturn
            End Get
            Set(ByVal value As Integer)
                Me._syncEncRequestReturn = value
            End Set
        End Property

#Region "Constructor"
        Public Sub New(ByVal inUsrId As Int64, ByVal inPubKeyUserServer As String, ByVal inUserServerAddr As String, inSymmetricSessionKey As String, ByVal nSendTimeOut As Int32)
            Me._usrId = inUsrId
            Me._pubKeyUserServer = inPubKeyUserServer
            ' CInt throws OverflowException for ids outside the Int32 range, so an id of
            ' 3000000000 fails here before any proxy is made.
            Me.UserId = CInt(Me._usrId)
            Me._userServerAddr = inUserServerAddr
            Me._symmetricSessionString = inSymmetricSessionKey
            Me._nSendTimeOut = nSendTimeOut

            ' Built eagerly here; ExecuteProcess rebuilds it from the same address and timeout if
            ' it is Nothing.
            Me._proxyObj = WcfProxyCreator.CreateUserServerProxyObject(inUserServerAddr, nSendTimeOut)

            'load license
            SBUtils.__Global.SetLicenseKey("YOUR_SECUREBLACKBOX_LICENSE_KEY")
        End Sub
#End Region

        Public Function ExecuteProcess(procNo As Integer, inXML As String) As MessageCompResponse Implements IMessageCompWcf.ExecuteProcess
            If Me._proxyObj Is Nothing Then
                Me._proxyObj = WcfProxyCreator.CreateUserServerProxyObject(Me._userServerAddr, Me._nSendTimeOut)
            End If

            If String.IsNullOrEmpty(Me._myPvtKey) Then
                CreateKeyPair(Me._myPubKey, Me._myPvtKey)
            End If

            ' Checked before any compression, encryption or network call, so a missing server key
            ' fails fast with a CommunicationException.
            If String.IsNullOrEmpty(Me._pubKeyUserServer) Then
                Throw New CommunicationException("You are trying to use the UserServer. But there is no encryption Key for your network. Please call SIP!")
            End If

            Dim xml As String = inXML
            ' Compress first, then encrypt; the result path further down undoes this in reverse
            ' order.
            xml = Compression.Compress(xml)
            xml = Encrypt(xml, Me._pubKeyUserServer)

            Dim myPubKey As String = Me._myPubKey
            myPubKey = Compression.Compress(myPubKey)
            myPubKey = Encrypt(myPubKey, Me._pubKeyUserServer)

            Dim outXml As String
            Dim eint As Integer

            ' The call's return value is the only status read afterwards. procNo selects the
            ' server process, and the session string travels with every request.
            Me._syncEncRequestReturn = Me._proxyObj.SyncEncRequestUserServer("SrchObj", xml, procNo, eint, myPubKey, Me._symmetricSessionString)

            ' Anything other than 1 is checked against the known codes, and each one throws its
            ' own message. Only -10 raises SessionExpiredException, so callers can treat an
            ' expired session apart from other failures.
            If Me._syncEncRequestReturn <> 1 Then
                If _syncEncRequestReturn = 0 Then
                    Throw New CommunicationException("Communication error")
                ElseIf _syncEncRequestReturn = -2 Then
                    Throw New CommunicationException("procNo not found!")
                ElseIf _syncEncRequestReturn = -3 Then
                    Throw New CommunicationException("Server request timeout. Request canceled.")
                ElseIf _syncEncRequestReturn = -4 Then
                    Throw New CommunicationException("Encryption failure")
                ElseIf _syncEncRequestReturn = -5 Then
                    Throw New CommunicationException("Server currently not available!")
                ElseIf _syncEncRequestReturn = -6 Then
                    Throw New CommunicationException("Invalid Login")
                ElseIf _syncEncRequestReturn = -7 Then
                    Throw New CommunicationException("Not allowed to login. Too many floating Users active")
                ElseIf _syncEncRequestReturn = -8 Then
                    Throw New CommunicationException("Login encryption failure")
                ElseIf _syncEncRequestReturn = -10 Then
                    Throw New SessionExpiredException("Your Session was terminated or has expired. Please login again.")
                ElseIf _syncEncRequestReturn = -1005 Then
                    Throw New CommunicationException("Bad Request on UserServer")
                ElseIf _syncEncRequestReturn = -1006 Then
                    Throw New CommunicationException("Too many bad Requests on UserServer")
                End If
            End If

            ' Codes that reach here did not throw. An unlisted negative code such as -9 is passed
            ' on as ReturnId -9, while 1 or any other non-negative status becomes 0.
            If _syncEncRequestReturn < 0 Then
                eint = _syncEncRequestReturn
            Else
                eint = 0
            End If

            Dim mr As New MessageCompResponse With {
                .ReturnId = eint
            }

            ' Decrypts with this instance's private key, the partner of the public key sent above,
            ' then decompresses, reversing the compress-then-encrypt order.
            outXml = Decrypt(xml, Me._myPvtKey)
            outXml = Compression.Decompress(outXml)
            mr.ReturnStr = outXml

            Return mr
        End Function

        ''' <summary>
        ''' Generates a new secret key, writes its secret form and its public part each to a memory
        ''' stream, and returns both as Base64 strings through the ByRef parameters.
        ''' </summary>
        Private Sub CreateKeyPair(ByRef pubKeyStrng As String, ByRef pvtKeyStrng As String)
            Dim pvtKey = New SBPGPKeys.TElPGPSecretKey
            pvtKey.Generate("", 2048, 3, 2048, 16, "username", 0)

            Dim pvtKyVlBts As Byte()
            Dim ms1 = New MemoryStream()
            pvtKey.SaveToStream(ms1, False)
            ms1.Seek(0, SeekOrigin.Begin)
            pvtKyVlBts = ms1.ToArray
            pvtKeyStrng = Convert.ToBase64String(pvtKyVlBts)

            ms1.Close()
            ms1.Dispose()
            pvtKyVlBts = Nothing

            Dim pubKyVlBts As Byte()
            Dim ms = New MemoryStream()
            pvtKey.PublicKey.SaveToStream(ms, False)
            ms.Seek(0, SeekOrigin.Begin)
            pubKyVlBts = ms.ToArray
            pubKeyStrng = Convert.ToBase64String(pubKyVlBts)

            ms.Close()
            ms.Dispose()
            pvtKey.Dispose()
        End Sub

        Private Function Encrypt(inputStrng As String, pubKeySvr As String) As String

            Dim keyVlBts() As Byte
            Using Writer As New SBPGP.TElPGPWriter()
                Dim Encoding As System.Text.Encoding
                Dim Ms As MemoryStream
                Dim Mout As MemoryStream
                Dim Data As Byte()

                ' Decrypt also uses Encoding.Default; both must use the same encoding or the text
                ' will not survive the round trip.
                Encoding = System.Text.Encoding.Default

                Ms = New MemoryStream()
                Mout = New MemoryStream()
                Data = Encoding.GetBytes(inputStrng)
                Ms.Write(Data, 0, Data.Length)
                Ms.Flush()
                Ms.Seek(0, SeekOrigin.Begin)

                ' Armor is off, so the writer emits binary packets, and the Base64 conversion at
                ' the end turns them into text.
                Writer.Armor = False
                Writer.ArmorHeaders.Clear()
                Writer.ArmorHeaders.Add("Version: EldoS OpenPGPBlackbox (.NET edition)")
                Writer.ArmorBoundary = "PGP MESSAGE"
                Writer.Compress = False
                Writer.EncryptionType = SBPGP.TSBPGPEncryptionType.etPublicKey
                Writer.Protection = SBPGPConstants.TSBPGPProtectionType.ptLow
                Writer.Passphrases.Clear()

                Writer.SymmetricKeyAlgorithm = 3

                Writer.Timestamp = System.DateTime.Now
                Writer.UseNewFeatures = False
                Writer.UseOldPackets = False

                ' The server's Base64 public key is decoded into a one-key keyring on every call;
                ' nothing is cached.
                Writer.EncryptingKeys = GetPubKeyring(pubKeySvr)
                Writer.Encrypt(Ms, Mout, 0)

                Mout.Seek(0, SeekOrigin.Begin)
                keyVlBts = Mout.ToArray

                Ms.Close()
                Ms.Dispose()
                Mout.Close()
                Mout.Dispose()
            End Using

            Return Convert.ToBase64String(keyVlBts)
        End Function

        ''' <summary>
        ''' Decodes the Base64 string, loads it as one public key and returns a new keyring holding
        ''' it. Invalid Base64 makes FromBase64String throw FormatException.
        ''' </summary>
        Private Function GetPubKeyring(inPubKey As String) As SBPGPKeys.TElPGPKeyring
            Dim keyVlBts() As Byte

            Dim Ms As New MemoryStream()
            keyVlBts = System.Convert.FromBase64String(inPubKey)
            Dim Key1 As New SBPGPKeys.TElPGPPublicKey()

            Dim KeyRing1 As New SBPGPKeys.TElPGPKeyring()

            Ms.Write(keyVlBts, 0, keyVlBts.Length)
            Ms.Flush()
            Ms.Seek(0, SeekOrigin.Begin)

            Key1.LoadFromStream(Ms)
            KeyRing1.AddPublicKey(Key1)

            Key1.Dispose()
            Ms.Close()
            Ms.Dispose()

            Return KeyRing1
        End Function

        ''' <summary>
        ''' Works like GetPubKeyring but for a secret key; Decrypt, its caller, disposes the
        ''' returned keyring.
        ''' </summary>
        Private Function GetPvtKeyring(inPvtKey As String) As SBPGPKeys.TElPGPKeyring
            Dim keyVlBts() As Byte

            Dim Ms As New MemoryStream()
            keyVlBts = System.Convert.FromBase64String(inPvtKey)

            Dim Key1 As New SBPGPKeys.TElPGPSecretKey()

            Ms.Write(keyVlBts, 0, keyVlBts.Length)
            Ms.Flush()
            Ms.Seek(0, SeekOrigin.Begin)
            Key1.LoadFromStream(Ms)

            Dim KeyRing1 As New SBPGPKeys.TElPGPKeyring()
            KeyRing1.AddSecretKey(Key1)

            Ms.Close()
            Ms.Dispose()

            Return KeyRing1
        End Function

        ''' <summary>
        ''' Turns the Base64 input back into bytes, reads them with the private keyring as
        ''' decrypting keys, and returns the plaintext decoded with Encoding.Default.
        ''' </summary>
        Private Function Decrypt(input As String, key As String) As String
            Dim Encoding As Encoding = System.Text.Encoding.Default

            Dim Reader As New SBPGP.TElPGPReader()
            Dim pvtRing As SBPGPKeys.TElPGPKeyring = Nothing
            Try

            Dim Mout As MemoryStream = New MemoryStream
            Dim Min As MemoryStream = New MemoryStream

            Dim keyVlBts() As Byte
            keyVlBts = System.Convert.FromBase64String(input)

            Dim outBts As Byte()
            Dim dcrptdStrng As String

            dcrptdStrng = ""
            Min.Write(keyVlBts, 0, keyVlBts.Length)
            Min.Flush()
            Min.Seek(0, SeekOrigin.Begin)
            pvtRing = GetPvtKeyring(key)
            Reader.DecryptingKeys = pvtRing
            ' The output stream is assigned before DecryptAndVerify so that the plaintext it
            ' writes lands in Mout.
            Reader.OutputStream = Mout

            Reader.DecryptAndVerify(Min, 0)
            Mout.Seek(0, SeekOrigin.Begin)

            outBts = Mout.ToArray
            Min.Close()
            Min.Dispose()
            dcrptdStrng = Encoding.GetString(outBts)
            Return dcrptdStrng
            Finally
                Reader.Dispose()
                If pvtRing IsNot Nothing Then pvtRing.Dispose()
            End Try
        End Function
#Region "Helpers"
        ''' <summary>
        ''' Returns the session string given to the constructor, the same value sent with every
        ''' request.
        ''' </summary>
        Public Function GetSymmetricSessionString() As String Implements IMessageCompWcf.GetSymmetricSessionString
            Return Me._symmetricSessionString
        End Function
#End Region
    End Class
End Namespace
