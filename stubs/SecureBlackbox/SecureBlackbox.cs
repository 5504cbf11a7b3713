// Stand-in for the SecureBlackbox PGP library (namespaces SBUtils, SBPGPConstants, SBPGPKeys, SBPGP).
// It holds only the members that the project calls (039 ProxyEncryption, 041 WcfMsgCompSymetric and
// WcfUserServerMsgComp_Unused, 012 MessageCompClient) and hands the OpenPGP work to BouncyCastle:
// keys and messages are read and written as standard OpenPGP packets (RFC 4880).
using System;
using System.Collections.Generic;
using System.IO;
using Org.BouncyCastle.Bcpg;
using Org.BouncyCastle.Bcpg.OpenPgp;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Crypto.Agreement;
using Org.BouncyCastle.Crypto.Generators;
using Org.BouncyCastle.Crypto.Parameters;
using Org.BouncyCastle.Math;
using Org.BouncyCastle.Security;

namespace SBUtils
{
    public static class __Global
    {
        private static string _licenseKey;

        /// <summary>The library's licence key call: the key is kept; it gates nothing here.</summary>
        public static void SetLicenseKey(string key)
        {
            _licenseKey = key;
        }
    }
}

namespace SBPGPConstants
{
    public enum TSBPGPProtectionType
    {
        ptLow
    }
}

namespace SBPGPKeys
{
    internal static class KeyIO
    {
        internal static byte[] ReadAll(Stream stream, int count)
        {
            var buffer = new MemoryStream();
            if (count > 0)
            {
                var bytes = new byte[count];
                int read, total = 0;
                while (total < count && (read = stream.Read(bytes, total, count - total)) > 0) total += read;
                buffer.Write(bytes, 0, total);
            }
            else
            {
                stream.CopyTo(buffer);
            }
            return buffer.ToArray();
        }

        internal static void Save(Stream stream, byte[] encoded, bool armor)
        {
            if (!armor)
            {
                stream.Write(encoded, 0, encoded.Length);
                return;
            }
            var armored = new ArmoredOutputStream(stream);
            armored.Write(encoded, 0, encoded.Length);
            armored.Dispose();
        }
    }

    /// <summary>A transferable public key: primary key, user ids, subkeys and their signatures.</summary>
    public class TElPGPPublicKey : IDisposable
    {
        internal PgpPublicKeyRing Ring;

        public void LoadFromStream(Stream stream)
        {
            Ring = new PgpPublicKeyRing(PgpUtilities.GetDecoderStream(stream));
        }

        public void SaveToStream(Stream stream, bool armor)
        {
            KeyIO.Save(stream, Ring.GetEncoded(), armor);
        }

        /// <summary>The key that messages are encrypted to: an encryption subkey, else the primary key.</summary>
        internal PgpPublicKey EncryptionKey
        {
            get
            {
                PgpPublicKey master = null;
                foreach (PgpPublicKey key in Ring.GetPublicKeys())
                {
                    if (!key.IsEncryptionKey) continue;
                    if (!key.IsMasterKey) return key;
                    master = key;
                }
                if (master == null) throw new PgpException("The key has no encryption key.");
                return master;
            }
        }

        public void Dispose()
        {
        }
    }

    /// <summary>A transferable secret key with its subkeys.</summary>
    public class TElPGPSecretKey : IDisposable
    {
        internal PgpSecretKeyRing Ring;

        public void LoadFromStream(Stream stream)
        {
            Ring = new PgpSecretKeyRing(PgpUtilities.GetDecoderStream(stream));
        }

        public void SaveToStream(Stream stream, bool armor)
        {
            KeyIO.Save(stream, Ring.GetEncoded(), armor);
        }

        public TElPGPPublicKey PublicKey
        {
            get
            {
                var encoded = new MemoryStream();
                foreach (PgpPublicKey key in Ring.GetPublicKeys()) key.Encode(encoded);
                return new TElPGPPublicKey { Ring = new PgpPublicKeyRing(encoded.ToArray()) };
            }
        }

        /// <summary>
        /// Makes a new key: a primary key and one subkey, algorithms given by their OpenPGP numbers
        /// (RSA 1, 2, 3; ElGamal 16), certified for userName. An empty passphrase leaves the secret
        /// key unprotected. expires: 0, the key does not expire.
        /// </summary>
        public void Generate(string passphrase, int bits, int algorithm, int subkeyBits, int subkeyAlgorithm,
            string userName, int expires)
        {
            if (expires != 0) throw new NotSupportedException("Only keys that do not expire are made here.");
            var random = new SecureRandom();
            DateTime now = DateTime.UtcNow;
            PgpKeyPair master = NewKeyPair(algorithm, bits, random, now);
            PgpKeyPair subkey = NewKeyPair(subkeyAlgorithm, subkeyBits, random, now);
            // An unprotected key takes the simple checksum (the SHA-1 one goes with a passphrase).
            bool isProtected = !string.IsNullOrEmpty(passphrase);
            var generator = new PgpKeyRingGenerator(PgpSignature.PositiveCertification, master, userName,
                isProtected ? SymmetricKeyAlgorithmTag.Aes128 : SymmetricKeyAlgorithmTag.Null,
                (passphrase ?? "").ToCharArray(), isProtected, null, null, random);
            generator.AddSubKey(subkey);
            // Read back from its encoding, so that the subkeys' public parts are subkey packets.
            Ring = new PgpSecretKeyRing(generator.GenerateSecretKeyRing().GetEncoded());
        }

        private static PgpKeyPair NewKeyPair(int algorithm, int bits, SecureRandom random, DateTime time)
        {
            IAsymmetricCipherKeyPairGenerator generator;
            switch (algorithm)
            {
                case 1:
                case 2:
                case 3:
                    generator = new RsaKeyPairGenerator();
                    generator.Init(new RsaKeyGenerationParameters(BigInteger.ValueOf(0x10001), random, bits, 100));
                    break;
                case 16:
                    generator = new ElGamalKeyPairGenerator();
                    generator.Init(new ElGamalKeyGenerationParameters(random, ElGamalGroup(bits, random)));
                    break;
                default:
                    throw new NotSupportedException("Public key algorithm " + algorithm + " is not supported.");
            }
            return new PgpKeyPair((PublicKeyAlgorithmTag)algorithm, generator.GenerateKeyPair(), time);
        }

        /// <summary>A published prime group of that size where there is one (a new one takes minutes).</summary>
        private static ElGamalParameters ElGamalGroup(int bits, SecureRandom random)
        {
            DHParameters group = bits == 1024 ? DHStandardGroups.rfc2409_1024
                : bits == 2048 ? DHStandardGroups.rfc3526_2048 : null;
            if (group != null) return new ElGamalParameters(group.P, group.G);
            var generator = new ElGamalParametersGenerator();
            generator.Init(bits, 20, random);
            return generator.GenerateParameters();
        }

        public void Dispose()
        {
        }
    }

    public class TElPGPKeyring : IDisposable
    {
        internal readonly List<TElPGPPublicKey> PublicKeys = new List<TElPGPPublicKey>();
        internal readonly List<TElPGPSecretKey> SecretKeys = new List<TElPGPSecretKey>();

        public void AddPublicKey(TElPGPPublicKey key)
        {
            PublicKeys.Add(key);
        }

        public void AddSecretKey(TElPGPSecretKey key)
        {
            SecretKeys.Add(key);
        }

        internal PgpSecretKey FindSecretKey(long keyId)
        {
            foreach (TElPGPSecretKey key in SecretKeys)
            {
                PgpSecretKey found = key.Ring.GetSecretKey(keyId);
                if (found != null) return found;
            }
            return null;
        }

        public void Dispose()
        {
        }
    }
}

namespace SBPGP
{
    using SBPGPConstants;
    using SBPGPKeys;

    public enum TSBPGPEncryptionType
    {
        etPublicKey
    }

    /// <summary>Encrypts data to the public keys of EncryptingKeys as one OpenPGP message.</summary>
    public class TElPGPWriter : IDisposable
    {
        public bool Armor { get; set; }
        public List<string> ArmorHeaders { get; } = new List<string>();
        public string ArmorBoundary { get; set; } = "PGP MESSAGE";
        public bool Compress { get; set; }
        public TSBPGPEncryptionType EncryptionType { get; set; }
        public TSBPGPProtectionType Protection { get; set; }
        public List<string> Passphrases { get; } = new List<string>();
        /// <summary>OpenPGP symmetric algorithm number (3 = CAST5, 7 = AES-128).</summary>
        public int SymmetricKeyAlgorithm { get; set; } = 7;
        public DateTime Timestamp { get; set; } = DateTime.Now;
        /// <summary>True adds the modification detection code (integrity packet).</summary>
        public bool UseNewFeatures { get; set; }
        /// <summary>True writes old-format packet headers.</summary>
        public bool UseOldPackets { get; set; }
        public TElPGPKeyring EncryptingKeys { get; set; }

        /// <summary>Encrypts count bytes of source (0: the rest of it) into dest.</summary>
        public void Encrypt(Stream source, Stream dest, int count)
        {
            byte[] data = KeyIO.ReadAll(source, count);
            var random = new SecureRandom();
            var algorithm = (SymmetricKeyAlgorithmTag)SymmetricKeyAlgorithm;
            PgpEncryptedDataGenerator encrypter = UseOldPackets
                ? new PgpEncryptedDataGenerator(algorithm, random, true)
                : new PgpEncryptedDataGenerator(algorithm, UseNewFeatures, random);
            if (EncryptingKeys == null || EncryptingKeys.PublicKeys.Count == 0)
                throw new PgpException("No encrypting keys are set.");
            foreach (TElPGPPublicKey key in EncryptingKeys.PublicKeys) encrypter.AddMethod(key.EncryptionKey);

            // The literal (and compressed) packets are built first, so the encrypted packet has a known length.
            var inner = new MemoryStream();
            var compresser = Compress ? new PgpCompressedDataGenerator(CompressionAlgorithmTag.Zip) : null;
            Stream literalTarget = compresser != null ? compresser.Open(inner) : inner;
            var literal = new PgpLiteralDataGenerator(UseOldPackets);
            using (Stream literalOut = literal.Open(literalTarget, PgpLiteralData.Binary, "", data.Length, Timestamp))
                literalOut.Write(data, 0, data.Length);
            compresser?.Close();
            byte[] plain = inner.ToArray();

            ArmoredOutputStream armored = null;
            if (Armor)
            {
                armored = new ArmoredOutputStream(dest, false);
                foreach (string header in ArmorHeaders)
                {
                    int colon = header.IndexOf(':');
                    if (colon > 0) armored.AddHeader(header.Substring(0, colon).Trim(), header.Substring(colon + 1).Trim());
                }
            }
            using (Stream encrypted = encrypter.Open(armored ?? dest, plain.Length))
                encrypted.Write(plain, 0, plain.Length);
            armored?.Dispose();
        }

        public void Dispose()
        {
        }
    }

    /// <summary>Decrypts an OpenPGP message with a secret key of DecryptingKeys into OutputStream.</summary>
    public class TElPGPReader : IDisposable
    {
        public TElPGPKeyring DecryptingKeys { get; set; }
        public Stream OutputStream { get; set; }

        /// <summary>
        /// Reads count bytes of source (0: the rest of it), decrypts them and writes the literal data
        /// to OutputStream. Signatures in the message are not checked: no verifying keys are given.
        /// </summary>
        public void DecryptAndVerify(Stream source, int count)
        {
            byte[] message = KeyIO.ReadAll(source, count);
            var factory = new PgpObjectFactory(PgpUtilities.GetDecoderStream(new MemoryStream(message)));
            PgpPublicKeyEncryptedData encrypted = null;
            for (PgpObject item = factory.NextPgpObject(); item != null; item = factory.NextPgpObject())
            {
                if (item is PgpEncryptedDataList list)
                {
                    PgpPrivateKey privateKey = null;
                    foreach (PgpEncryptedData data in list.GetEncryptedDataObjects())
                    {
                        if (!(data is PgpPublicKeyEncryptedData keyData) || DecryptingKeys == null) continue;
                        PgpSecretKey secretKey = DecryptingKeys.FindSecretKey(keyData.KeyId);
                        if (secretKey == null) continue;
                        privateKey = secretKey.ExtractPrivateKey(new char[0]);
                        encrypted = keyData;
                        break;
                    }
                    if (privateKey == null) throw new PgpException("No secret key for this message.");
                    factory = new PgpObjectFactory(encrypted.GetDataStream(privateKey));
                }
                else if (item is PgpCompressedData compressed)
                {
                    factory = new PgpObjectFactory(compressed.GetDataStream());
                }
                else if (item is PgpLiteralData literal)
                {
                    literal.GetDataStream().CopyTo(OutputStream);
                }
            }
            if (encrypted != null && encrypted.IsIntegrityProtected() && !encrypted.Verify())
                throw new PgpException("The message failed its integrity check.");
        }

        public void Dispose()
        {
        }
    }
}
