Imports System.Reflection
Imports Org.BouncyCastle.Bcpg
Imports Org.BouncyCastle.Bcpg.OpenPgp
Imports Org.BouncyCastle.Crypto
Imports Org.BouncyCastle.Crypto.Generators
Imports Org.BouncyCastle.Security

Namespace IxsaLixTests

    Public Class ProxyEncryptionTests

        ''' <summary>
        ''' The embedded secret key is a placeholder, so the class gets a fresh key pair (binary
        ''' OpenPGP, Base64, as in the file) for the test and its own keys back afterwards.
        ''' </summary>
        <Fact>
        Public Sub DecryptOfEncryptGivesTheTextBack()
            ' A fresh 1024-bit RSA pair is wrapped as an OpenPGP key. With
            ' SymmetricKeyAlgorithmTag.Null and an empty passphrase the secret key is stored
            ' unprotected, so it can be read without a passphrase.
            Dim rsa As New RsaKeyPairGenerator()
            rsa.Init(New KeyGenerationParameters(New SecureRandom(), 1024))
            Dim pair As New PgpKeyPair(PublicKeyAlgorithmTag.RsaGeneral, rsa.GenerateKeyPair(), DateTime.UtcNow)
            Dim rings As New PgpKeyRingGenerator(PgpSignature.PositiveCertification, pair, "test", SymmetricKeyAlgorithmTag.Null,
                                                 New Char() {}, False, Nothing, Nothing, New SecureRandom())

            ' The class keeps its keys as Base64 text in private static fields. Their old values
            ' are held so that Finally can put them back for other tests.
            Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Static
            Dim pubField As FieldInfo = GetType(IxsaLix.ProxyEncryption).GetField("_pubKeyStrng", flags)
            Dim pvtField As FieldInfo = GetType(IxsaLix.ProxyEncryption).GetField("_pvtKeyStrng", flags)
            Dim oldPub As Object = pubField.GetValue(Nothing)
            Dim oldPvt As Object = pvtField.GetValue(Nothing)
            Try
                ' The encoded key rings are stored as Base64 text, in the same form as the keys
                ' the class holds.
                pubField.SetValue(Nothing, Convert.ToBase64String(rings.GeneratePublicKeyRing().GetEncoded()))
                pvtField.SetValue(Nothing, Convert.ToBase64String(rings.GenerateSecretKeyRing().GetEncoded()))

                Dim encrypted As String = IxsaLix.ProxyEncryption.Encrypt("proxyuser:secret 42")

                ' An OpenPGP message encrypted to the key that was set.
                Dim list = DirectCast(New PgpObjectFactory(Convert.FromBase64String(encrypted)).NextPgpObject(), PgpEncryptedDataList)
                Assert.Equal(pair.KeyId, DirectCast(list(0), PgpPublicKeyEncryptedData).KeyId)
                ' Decrypt uses the secret key that was set and must give back the original text.
                Assert.Equal("proxyuser:secret 42", IxsaLix.ProxyEncryption.Decrypt(encrypted))
            Finally
                pubField.SetValue(Nothing, oldPub)
                pvtField.SetValue(Nothing, oldPvt)
            End Try
        End Sub

    End Class

End Namespace
