' Encrypts text into a Base64 string with an OpenPGP public key and turns such strings back into
' text with the matching secret key. Encrypt and Decrypt each stage bytes in a rewound
' MemoryStream. Each gets a one-key keyring from GetKeyring, built from a Base64 key held in a
' shared field. Encrypt writes unarmored binary packets and then Base64-encodes them, so Decrypt
' must Base64-decode before reading the message. Failures are reported and give an empty string.
Imports System.IO
Imports System.Text
Imports SBPGP
Imports SBPGPKeys

Public Class ProxyEncryption

#Region "Static Properties"

    ''' <summary>
    ''' Base64 of a binary public key, loaded by Encrypt through GetKeyring with pub True.
    ''' </summary>
    Private Shared _pubKeyStrng As String = _
        "xo0EUJqCKQMEAMVo+LoiNN98kgq38Ec3F7AqKqt04uOlYF7pi285uoZj1axaY1SK" & _
        "85XkUn3cu/e2HnloDeNX8iIb4u7qVEfVfBFPiMvvJCQk5K+cHbfNMb59obuy4tVV" & _
        "WzpDym9QtQ4EwDzTg3dlw8K5Nzlys8LYH6c8vgaefXjS6xWPEKC91whLABEBAAHN" & _
        "CHVzZXJuYW1lwp8EEAMCABMCmQEFAlCagiwJEFZB9h0gbLbWAABAyAQAtwwEkTVw" & _
        "pTaIL7u8aQVTSzoeosp1MbwkgJoOuxGT5GGimMggDylTcXmAYxEIw07ppeHqFVry" & _
        "1eYJMjqs69LlLkHi0/DffcG3PWR8JKAwazQMeJuJ9WrkpZQSRdc+nPW+zhCM2qVe" & _
        "4T11zgzufrnzV3zDO15Cns993a8plJVeP0HOwE0EUJqCLBAEAPXn3d6js4/HxEIX" & _
        "CHVaDeO4bxuUXRA2QVU+KFIPMLwY6hQmZOg5S+Euvl7QpxUTqR5zFc3SGgBX2aiY" & _
        "Bhxamk1+a9v9H5hzWIxdedS44LjwcwEcotcj6maRxONxL4un5SCEmofNxA2wD8nu" & _
        "N0/HPPAZJMV2Kp5r8F+6rLTM0cOHAAQLA/9DJKAoC59Fm4X3VfVb3LwJDa3Rfxps" & _
        "k0vXcYxO15ujVTiYgttJ8Dp/YZsGUSrLhzAWBM3aV3mkqeIAwubMoXau+Sk9ALNS" & _
        "VQoqOvUvDse55rnOyDwLeL9VUI00IEokyjg4rlevlIQ63cdyj34/X+8fIWWxOoAm" & _
        "R8f2vfAcESyCNsKcBBgDAgAQBQJQmoIsCRBWQfYdIGy21gAAoQwD/0g4yjtfADW6" & _
        "XFARkefGtNhgnTc3wgeJL5Z4DCA8EsifAEx6vizkx3TxHlUBnllVdq/JD9YEX9q7" & _
        "NC37udktQQ4hBsy/sfCFTH0q2yb5QV2IOfDtd4GybGwI6WifFV993vXF2/p7vjlo" & _
        "DIEz+2M7QOe3wSEbXUywIwkyE+I/VbJK"

    ''' <summary>
    ''' Base64 of the secret key that Decrypt loads through GetKeyring with pub False; it must pair
    ''' with _pubKeyStrng for a round trip to work.
    ''' </summary>
    Private Shared _pvtKeyStrng As String = "<PGP_PRIVATE_KEY_BASE64>"

#End Region

#Region "Static Functions"

    Public Shared Function Encrypt(ByVal inputVal As String) As String

        ' Blank or whitespace-only input returns an empty string without being encrypted, so an
        ' empty result alone does not signal an error.
        If inputVal.Trim = "" Then
            Return ""
        End If

        SBUtils.__Global.SetLicenseKey("<SECUREBLACKBOX_LICENSE_KEY>")

        Try

            Dim encodingType As Encoding = Encoding.Default

            Dim dataArr, resultArr As Byte()
            Dim pgpW As New SBPGP.TElPGPWriter
            Dim inStream As MemoryStream = New MemoryStream()
            Dim outStream As MemoryStream = New MemoryStream()

            dataArr = encodingType.GetBytes(inputVal)

            Dim result As String = ""

            inStream.Write(dataArr, 0, dataArr.Length)
            inStream.Flush()
            ' Rewinds so the writer reads the bytes just written from the start rather than from
            ' the end of the stream.
            inStream.Seek(0, SeekOrigin.Begin)

            pgpW.Armor = False
            pgpW.ArmorHeaders.Clear()
            pgpW.ArmorHeaders.Add("Version: EldoS OpenPGPBlackbox (.NET edition)")
            pgpW.ArmorBoundary = "PGP MESSAGE"
            pgpW.Compress = False
            pgpW.EncryptionType = Nothing
            pgpW.Protection = SBPGPConstants.TSBPGPProtectionType.ptLow
            pgpW.Passphrases.Clear()
            pgpW.SymmetricKeyAlgorithm = 3
            pgpW.Timestamp = DateTime.Now
            pgpW.UseNewFeatures = False
            pgpW.UseOldPackets = False
            
            pgpW.EncryptingKeys = GetKeyring(_pubKeyStrng, True)

            pgpW.Encrypt(CType(inStream, Stream), CType(outStream, Stream), 0)

            outStream.Seek(0, SeekOrigin.Begin)

            resultArr = outStream.ToArray

            inStream.Close() : inStream.Dispose()
            outStream.Close() : outStream.Dispose()

            ' The binary message becomes Base64 text, e.g. 3 bytes become 4 characters.
            result = Convert.ToBase64String(resultArr)

            Return result

        Catch ex As Exception
            Diagnostics.ErrorReporting.ReportError(ex)

            Return ""
        End Try

    End Function

    Public Shared Function Decrypt(ByVal encryptedVal As String) As String

        If encryptedVal.Trim = "" Then
            Return ""
        End If

        SBUtils.__Global.SetLicenseKey("<SECUREBLACKBOX_LICENSE_KEY>")

        Try
            Dim encodingType As Encoding = Encoding.Default

            Dim dataArr, resultArr As Byte()
            Dim pgpR As New SBPGP.TElPGPReader
            Dim outStream As MemoryStream = New MemoryStream()
            Dim inStream As MemoryStream = New MemoryStream()

            ' Malformed Base64 throws here and is caught below, giving an empty string.
            dataArr = Convert.FromBase64String(encryptedVal)

            Dim result As String = ""

            inStream.Write(dataArr, 0, dataArr.Length)
            inStream.Flush()
            inStream.Seek(0, SeekOrigin.Begin)

            pgpR.DecryptingKeys = GetKeyring(_pvtKeyStrng, False)
            ' The reader writes the plaintext into outStream, which is read only after
            ' DecryptAndVerify returns.
            pgpR.OutputStream = outStream
            pgpR.DecryptAndVerify(CType(inStream, Stream), 0)

            outStream.Seek(0, SeekOrigin.Begin)

            resultArr = outStream.ToArray()

            inStream.Close() : inStream.Dispose()

            ' Encoding.Default mirrors Encrypt, so text round-trips when both run under the same
            ' default encoding.
            result = encodingType.GetString(resultArr)

            Return result

        Catch ex As Exception
            Diagnostics.ErrorReporting.ReportError(ex)

            Return ""
        End Try

    End Function

    Private Shared Function GetKeyring(ByVal keyStrng As String, ByVal pub As Boolean) As TElPGPKeyring
        Dim memStream As New MemoryStream()
        ' Decoded outside the Try, so bad Base64 propagates to the caller, where Encrypt and
        ' Decrypt catch it.
        Dim byteVal() As Byte = Convert.FromBase64String(keyStrng)
        Dim result As New TElPGPKeyring()

        Try
            memStream.Write(byteVal, 0, byteVal.Length)
            memStream.Flush()
            memStream.Seek(0, SeekOrigin.Begin)

            ' pub chooses whether the bytes are parsed as a public key for encrypting or a secret
            ' key for decrypting; the keyring then holds just that key.
            If pub = True Then
                Dim pubKey As New SBPGPKeys.TElPGPPublicKey
                pubKey.LoadFromStream(CType(memStream, Stream))
                result.AddPublicKey(pubKey)
            Else
                Dim secKey As New SBPGPKeys.TElPGPSecretKey
                secKey.LoadFromStream(CType(memStream, Stream))
                result.AddSecretKey(secKey)
            End If

            memStream.Close() : memStream.Dispose()
        Catch ex As Exception
            ' A load failure is only reported; the keyring is still returned, without the key, and
            ' the caller proceeds with it.
            Diagnostics.ErrorReporting.ReportError(ex)
        End Try

        Return result
    End Function

#End Region

End Class
