Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.ServiceModel.Channels

''' <summary>
''' Builds WCF client channels in code rather than from configuration, one per service contract; the
''' methods hold no state and each call returns a new channel.
''' </summary>
Public Class WcfProxyCreator

    ''' <summary>
    ''' Downloads the bytes at a fixed HTTP address and decodes them as ASCII, so any byte outside
    ''' ASCII comes back as a question mark; network errors surface as WebClient exceptions.
    ''' </summary>
    Public Shared Function DownloadTargetInfo() As String
        Dim ws As New System.Net.WebClient
        Dim b() As Byte
        b = ws.DownloadData("http://info.example/serverinfo.php")
        Return System.Text.Encoding.ASCII.GetString(b)
    End Function

    ''' <summary>
    ''' endPointAdrS must be an absolute URI, or the EndpointAddress constructor throws before any
    ''' channel is made.
    ''' </summary>
    Friend Shared Function CreateProxyObject(ByVal endPointAdrS As String) As MessageCompClient.WcfProxy.Itf
        Dim wsBind As New WSHttpBinding
        wsBind.TransactionFlow = False
        wsBind.Security.Transport.ClientCredentialType = HttpClientCredentialType.Windows
        wsBind.Security.Mode = SecurityMode.None
        ' Raising both quotas to Int32.MaxValue lets large compressed and encrypted payloads
        ' through, which the default WCF reader limits would reject.
        wsBind.ReaderQuotas.MaxStringContentLength = Int32.MaxValue
        wsBind.MaxReceivedMessageSize = Int32.MaxValue
        ' Opening and receiving never time out, while sending one request is allowed at most five
        ' minutes.
        wsBind.OpenTimeout = TimeSpan.MaxValue
        wsBind.ReceiveTimeout = TimeSpan.MaxValue
        wsBind.SendTimeout = TimeSpan.FromMinutes(5)
        Dim endPoint As New EndpointAddress(endPointAdrS)
        Return ChannelFactory(Of MessageCompClient.WcfProxy.Itf).CreateChannel(wsBind, endPoint)
    End Function
    ''' <summary>
    ''' Composes a plain HTTP address from hostname, a colon, the port and the fixed MsgCompWCFSvc
    ''' path, so host srv01 with port 8080 targets srv01:8080/MsgCompWCFSvc, then uses the string
    ''' overload.
    ''' </summary>
    Friend Shared Function CreateProxyObject(ByVal hostname As String, ByVal port As Integer) As MessageCompClient.WcfProxy.Itf
        Return CreateProxyObject("http://" & hostname & ":" & port.ToString & "/MsgCompWCFSvc")
    End Function

    ''' <summary>
    ''' Same binding settings as CreateProxyObject except that security mode is Transport, so
    ''' svrAddr has to use the https scheme or channel creation fails.
    ''' </summary>
    Friend Shared Function CreateUserServerProxyObject(ByVal svrAddr As String) As MessageCompClient.WcfProxy.UserServerItf
        ' Backslashes are turned into forward slashes first, so an address typed with backslashes
        ' such as a\b\c becomes a/b/c and still parses as a URI.
        svrAddr = svrAddr.Replace("\", "/")
        Dim wsBind As New WSHttpBinding
        wsBind.TransactionFlow = False
        wsBind.Security.Transport.ClientCredentialType = HttpClientCredentialType.Windows
        wsBind.Security.Mode = SecurityMode.Transport
        wsBind.ReaderQuotas.MaxStringContentLength = Int32.MaxValue
        wsBind.MaxReceivedMessageSize = Int32.MaxValue
        wsBind.OpenTimeout = TimeSpan.MaxValue
        wsBind.ReceiveTimeout = TimeSpan.MaxValue
        wsBind.SendTimeout = TimeSpan.FromMinutes(5)
        Dim endPoint As New EndpointAddress(svrAddr)
        Return ChannelFactory(Of MessageCompClient.WcfProxy.UserServerItf).CreateChannel(wsBind, endPoint)
    End Function

End Class

''' <summary>
''' Sends one request per ExecuteProcess call to the user server: the XML is compressed and
''' PGP-encrypted to the server's public key, the client's own public key goes along, and the reply
''' is decrypted with the client's private key.
''' </summary>
Public Class WcfUserServerMsgComp
    Implements IMessageCompWcf

    Private _UserId As Integer

    Public Property UserId() As Integer Implements IMessageComp.UserId
        Get
            Return _UserId
        End Get
        Set(ByVal value As Integer)
            _UserId = value
        End Set
    End Property

    ''' <summary>
    ''' Supplies the Id for UserId and the server public key, which must be present before
    ''' ExecuteProcess sends anything.
    ''' </summary>
    Private _user As IxsaLix.Types.User
    Private _userServerAddr As String
    Private _proxyObj As MessageCompClient.WcfProxy.UserServerItf
    ''' <summary>
    ''' Both keys are Base64 of serialized PGP keys; they start empty, are generated on the first
    ''' ExecuteProcess and are reused for the rest of the object's lifetime.
    ''' </summary>
    Private _myPvtKey As String
    Private _myPubKey As String
    ''' <summary>
    ''' Sent unchanged as sessnStr with every request and handed back by GetSymmetricSessionString.
    ''' </summary>
    Private _symmetricSessionString As String

    ''' <summary>
    ''' inUser must not be Nothing because its Id is read at once; the channel is created here, so
    ''' an address the binding rejects fails construction rather than the first call.
    ''' </summary>
    Public Sub New(ByVal inUser As IxsaLix.Types.User, ByVal inUserServerAddr As String, ByVal inSymmetricSessionKey As String)
        _user = inUser
        UserId = inUser.Id
        _userServerAddr = inUserServerAddr
        _symmetricSessionString = inSymmetricSessionKey
        _proxyObj = WcfProxyCreator.CreateUserServerProxyObject(inUserServerAddr)
        SBUtils.__Global.SetLicenseKey("YOUR_SECUREBLACKBOX_LICENSE_KEY")
    End Sub

    Public Function ExecuteProcess(ByVal procNo As Integer, ByVal inXML As String) As MessageCompResponse Implements IMessageCompWcf.ExecuteProcess

        ' The channel is reused across calls and only rebuilt from the stored address when it is
        ' Nothing.
        If _proxyObj Is Nothing Then
            _proxyObj = WcfProxyCreator.CreateUserServerProxyObject(_userServerAddr)
        End If

        ' Keys are generated only while the private key is empty, so every request from one
        ' instance carries the same client public key.
        If String.IsNullOrEmpty(_myPvtKey) Then
            'Creating a new key pair
            CreateKeyPair(_myPubKey, _myPvtKey)
        End If

        ' This check runs after key generation, so a user without a server key still triggers one
        ' key-pair generation before the exception.
        If String.IsNullOrEmpty(_user.PubKeyUserServer) Then
            Throw New CommunicationException("You are trying to use the UserServer. But there is no encryption Key for your network. Please call SIP!")
        End If

        'Encrypt Response String and Public Key for this and following communications 
        Dim requestTypeS As String = "SrchObj"

        Dim iDS As Integer = 0
        Dim strTmp As String = inXML

        ' The request is compressed and then encrypted; the reply is undone in reverse order,
        ' decrypted and then decompressed, so the server must follow the same order.
        strTmp = Compression.Compress(strTmp)
        strTmp = Encrypt(strTmp, _user.PubKeyUserServer)

        ' The client public key is compressed and encrypted to the server key like the request
        ' body, and the server uses it to encrypt the reply.
        Dim myPubKey As String = _myPubKey
        myPubKey = Compression.Compress(myPubKey)
        myPubKey = Encrypt(myPubKey, _user.PubKeyUserServer)


        ' xmlStr is ByRef, so after the call strTmp holds the server's reply instead of the
        ' request, and that reply is what gets decrypted below.
        Dim operationResCode As Integer = _proxyObj.SyncEncRequestUserServer(requestTypeS, strTmp, procNo, iDS, myPubKey, _symmetricSessionString)

        ' Only the listed codes throw; 1 passes through, and any other value, such as 2 or -9,
        ' continues without an exception.
        Select Case operationResCode
            Case 1
            Case 0
                Throw New CommunicationException("Communication error")
            Case -2
                Throw New CommunicationException("procNo not found!")
            Case -3
                Throw New CommunicationException("Server request timeout. Request canceled.")
            Case -4
                Throw New CommunicationException("Encryption failure")
            Case -5
                Throw New CommunicationException("Server currently not available!")
            Case -6
                Throw New CommunicationException("Invalid Login")
            Case -7
                Throw New CommunicationException("Not allowed to login. Too many floating Users active")
            Case -8
                Throw New CommunicationException("Login encryption failure")
            Case -10
                Throw New SessionExpiredException("Your Session was terminated or has expired. Please login again.")
            Case -1005
                Throw New CommunicationException("Bad Request on UserServer")
            Case -1006
                Throw New CommunicationException("Too many bad Requests on UserServer")
        End Select

        ' A negative code that did not throw becomes ReturnId, any other code gives 0; for example
        ' 1 yields 0 and -9 yields -9.
        Dim rVal As Integer
        If operationResCode < 0 Then
            rVal = operationResCode
        Else
            rVal = 0
        End If

        Dim returnResponse As New MessageCompResponse
        returnResponse.ReturnId = rVal
        ' Uses the private key matching the public key sent in this same request.
        Dim returnString As String = Decrypt(strTmp, _myPvtKey)

        returnString = Compression.Decompress(returnString)

        returnResponse.ReturnStr = returnString

        Return returnResponse

    End Function

    ''' <summary>
    ''' Generates a new PGP secret key, serializes the secret key and then its public key to memory
    ''' without armor, and returns each as Base64 through the ByRef parameters.
    ''' </summary>
    Private Sub CreateKeyPair(ByRef pubKeyStrng As String, ByRef pvtKeyStrng As String)

        'Basic Settings for OpenPGP

        Dim KeysForOpenPGP = New SBPGPKeys.TElPGPSecretKey

        'Generate Keys.
        KeysForOpenPGP.Generate("", 2048, 3, 2048, 16, "username", 0)


        Dim outputStream As IO.MemoryStream = New IO.MemoryStream()

        KeysForOpenPGP.SaveToStream(outputStream, False)
        outputStream.Seek(0, IO.SeekOrigin.Begin)
        Dim tmpStrng() As Byte = outputStream.ToArray()


        pvtKeyStrng = Convert.ToBase64String(tmpStrng)
        outputStream.Close()
        outputStream.Dispose()
        tmpStrng = Nothing


        Dim outputStreampub As IO.MemoryStream = New IO.MemoryStream()
        KeysForOpenPGP.PublicKey.SaveToStream(outputStreampub, False)
        outputStreampub.Seek(0, IO.SeekOrigin.Begin)
        tmpStrng = outputStreampub.ToArray()

        pubKeyStrng = Convert.ToBase64String(tmpStrng)
        outputStreampub.Close()
        outputStreampub.Dispose()
        KeysForOpenPGP.Dispose()

    End Sub

    ''' <summary>
    ''' Converts the text with the system default ANSI encoding, encrypts it to the one public key
    ''' given as Base64, and returns the binary PGP output as Base64 so it fits a string parameter.
    ''' </summary>
    Private Function Encrypt(ByVal inputStrng As String, ByVal pubKeySvr As String) As String

        'Encrypt using Server Pub Key
        Dim tmpBytes() As Byte
        Using Encrypter As New SBPGP.TElPGPWriter
            Dim LocalEncoding As System.Text.Encoding = System.Text.Encoding.Default

            Dim inputStream As System.IO.MemoryStream = New System.IO.MemoryStream
            Dim outputStream As System.IO.MemoryStream = New System.IO.MemoryStream
            tmpBytes = LocalEncoding.GetBytes(inputStrng)
            inputStream.Write(tmpBytes, 0, tmpBytes.Length)
            inputStream.Flush()
            inputStream.Seek(0, IO.SeekOrigin.Begin)

            Encrypter.Armor = False
            Encrypter.ArmorHeaders.Clear()
            Encrypter.ArmorHeaders.Add("Version: EldoS OpenPGPBlackbox (.NET edition)")
            Encrypter.ArmorBoundary = "PGP MESSAGE"
            Encrypter.Compress = False
            Encrypter.EncryptionType = SBPGP.TSBPGPEncryptionType.etPublicKey
            Encrypter.Protection = SBPGPConstants.TSBPGPProtectionType.ptLow
            ' A malformed Base64 key throws a FormatException from Convert inside GetPubKeyring.
            Encrypter.EncryptingKeys = GetPubKeyring(pubKeySvr)
            Encrypter.Passphrases.Clear()
            Encrypter.SymmetricKeyAlgorithm = 3
            Encrypter.Timestamp = DateTime.Now
            Encrypter.UseNewFeatures = False
            Encrypter.UseOldPackets = False

            ' The input stream was rewound above so encryption starts at its first byte.
            Encrypter.Encrypt(inputStream, outputStream, 0)
            outputStream.Seek(0, IO.SeekOrigin.Begin)
            tmpBytes = outputStream.ToArray()
            inputStream.Close()
            inputStream.Dispose()
            outputStream.Close()
            outputStream.Dispose()
        End Using

        Return System.Convert.ToBase64String(tmpBytes)

    End Function

    ''' <summary>
    ''' Decodes one Base64 serialized public key and wraps it in a new key ring that the caller
    ''' receives.
    ''' </summary>
    Private Function GetPubKeyring(ByVal inPubKey As String) As SBPGPKeys.TElPGPKeyring


        Dim CurrentKey As New SBPGPKeys.TElPGPPublicKey
        Dim Keyring As New SBPGPKeys.TElPGPKeyring
        Dim bytesTmp() As Byte = System.Convert.FromBase64String(inPubKey)
        Dim inputStream As System.IO.MemoryStream = New System.IO.MemoryStream


        inputStream.Write(bytesTmp, 0, (bytesTmp).Length)
        inputStream.Flush()
        inputStream.Seek(0, IO.SeekOrigin.Begin)
        CurrentKey.LoadFromStream(inputStream)
        Keyring.AddPublicKey(CurrentKey)
        CurrentKey.Dispose()

        inputStream.Close()
        inputStream.Dispose()
        Return Keyring

    End Function

    ''' <summary>
    ''' Counterpart of GetPubKeyring for the secret key; Decrypt disposes the returned ring through
    ''' its Using block.
    ''' </summary>
    Private Function GetPvtKeyring(ByVal inPvtKey As String) As SBPGPKeys.TElPGPKeyring

        Dim CurrentKey As New SBPGPKeys.TElPGPSecretKey
        Dim bytesTmp() As Byte = System.Convert.FromBase64String(inPvtKey)
        Dim inputStream As System.IO.MemoryStream = New System.IO.MemoryStream
        inputStream.Write(bytesTmp, 0, (bytesTmp).Length)
        inputStream.Flush()
        inputStream.Seek(0, IO.SeekOrigin.Begin)
        CurrentKey.LoadFromStream(inputStream)

        Dim Keyring As New SBPGPKeys.TElPGPKeyring

        Keyring.AddSecretKey(CurrentKey)

        inputStream.Close()
        inputStream.Dispose()

        Return Keyring

    End Function

    ''' <summary>
    ''' Reverses Encrypt: Base64 to PGP bytes, decryption with the private key, then bytes to text
    ''' with the same default encoding Encrypt used, which the round trip depends on.
    ''' </summary>
    Private Function Decrypt(ByVal input As String, ByVal key As String) As String

        Dim LocalEncoding As System.Text.Encoding = System.Text.Encoding.Default
        Dim Decrypter As New SBPGP.TElPGPReader

        Dim inputStream As System.IO.MemoryStream = New System.IO.MemoryStream
        Dim outputStream As System.IO.MemoryStream = New System.IO.MemoryStream

        Dim tmpStrng() As Byte = System.Convert.FromBase64String(input)
        Dim outputString As String = ""
        inputStream.Write(tmpStrng, 0, tmpStrng.Length)
        inputStream.Flush()
        inputStream.Seek(0, IO.SeekOrigin.Begin)

        Using ring As SBPGPKeys.TElPGPKeyring = GetPvtKeyring(key)
            Try
                Decrypter.DecryptingKeys = ring
                ' The reader writes plaintext into this stream, so it must be attached before
                ' DecryptAndVerify runs.
                Decrypter.OutputStream = outputStream
                'To call decryption the Keys must be known.
                Decrypter.DecryptAndVerify(inputStream, 0)
            Finally
                ' The reader is disposed even when decryption throws, and the exception still
                ' reaches the caller of ExecuteProcess.
                Decrypter.Dispose()
            End Try
        End Using
        outputStream.Seek(0, IO.SeekOrigin.Begin)
        tmpStrng = outputStream.ToArray()


        inputStream.Close()
        inputStream.Dispose()

        outputString = LocalEncoding.GetString(tmpStrng)


        Return outputString

    End Function

    ''' <summary>
    ''' Returns the string given to the constructor; nothing in the class changes it afterwards.
    ''' </summary>
    Public Function GetSymmetricSessionString() As String Implements IMessageCompWcf.GetSymmetricSessionString
        Return _symmetricSessionString
    End Function
End Class
