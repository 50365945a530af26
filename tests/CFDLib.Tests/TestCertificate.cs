using System;
using System.IO;
using System.Text;
using Org.BouncyCastle.Asn1.X509;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Crypto.Generators;
using Org.BouncyCastle.Crypto.Operators;
using Org.BouncyCastle.Math;
using Org.BouncyCastle.Pkcs;
using Org.BouncyCastle.Security;
using Org.BouncyCastle.X509;

namespace CFDLib.Tests
{
    /// <summary>
    /// A CSD-like certificate (.cer, DER) and its password-protected private key (.key,
    /// PKCS#8 DER) made at run time in a folder of their own. The serial number holds the
    /// certificate number as ASCII digits, as SAT's do.
    /// </summary>
    internal sealed class TestCertificate
    {
        public const string Password = "12345678a";

        public string Folder { get; private set; }
        public string CertificateFile { get; private set; }
        public string KeyFile { get; private set; }
        public string Number { get; private set; }
        public DateTime NotAfter { get; private set; }

        public TestCertificate(int keySize, string number, DateTime notAfter)
        {
            this.Number = number;
            this.NotAfter = notAfter;
            this.Folder = Path.Combine(Path.GetTempPath(), "csdtest_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(this.Folder);

            RsaKeyPairGenerator generator = new RsaKeyPairGenerator();
            generator.Init(new KeyGenerationParameters(new SecureRandom(), keySize));
            AsymmetricCipherKeyPair pair = generator.GenerateKeyPair();

            X509V3CertificateGenerator certificateGenerator = new X509V3CertificateGenerator();
            certificateGenerator.SetSerialNumber(new BigInteger(1, Encoding.ASCII.GetBytes(number)));
            X509Name name = new X509Name("CN=EMPRESA DE PRUEBA, O=EMPRESA DE PRUEBA, C=MX");
            certificateGenerator.SetIssuerDN(name);
            certificateGenerator.SetSubjectDN(name);
            certificateGenerator.SetNotBefore(DateTime.UtcNow.AddDays(-1));
            certificateGenerator.SetNotAfter(notAfter.ToUniversalTime());
            certificateGenerator.SetPublicKey(pair.Public);
            X509Certificate certificate = certificateGenerator.Generate(new Asn1SignatureFactory("SHA256WithRSA", pair.Private));

            this.CertificateFile = Path.Combine(this.Folder, "csd.cer");
            File.WriteAllBytes(this.CertificateFile, certificate.GetEncoded());
            this.KeyFile = Path.Combine(this.Folder, "csd.key");
            byte[] salt = new byte[8];
            new SecureRandom().NextBytes(salt);
            File.WriteAllBytes(this.KeyFile, PrivateKeyFactory.EncryptKey("PBEWithSHAAnd3-KeyTripleDES-CBC", Password.ToCharArray(), salt, 2048, pair.Private));
        }

        /// <summary>
        /// Imports the key as the program does (FirebirdCryptography.ExtractAndEncryptPrivateKeyEx)
        /// and keeps a copy of the encrypted key file in the folder.
        /// </summary>
        public string Import(out Cryptography.Entities.CertificateInfo info)
        {
            string keyFile = Path.Combine(this.Folder, "csd.fkey");
            // The import writes to one temporary file name; another test run may overwrite it
            // before the copy, so the copy is checked against this certificate.
            for (int attempt = 0; ; attempt++)
            {
                info = new Cryptography.Components.FirebirdCryptography().ExtractAndEncryptPrivateKeyEx(this.KeyFile, Password, this.CertificateFile, null);
                if (info.State != Cryptography.Enums.CertificateInfoState.Successful)
                {
                    throw new InvalidOperationException(info.State.ToString());
                }
                File.Copy(info.ResultKeyFile, keyFile, true);
                if (this.Signs(keyFile, info.PrivateKeyLength) || attempt == 3)
                {
                    return keyFile;
                }
            }
        }

        private bool Signs(string keyFile, int keyLength)
        {
            try
            {
                string seal = new Cryptography.Components.FirebirdCryptography { PrivateKeySize = keyLength }.EncryptDataSHA256("x", keyFile);
                System.Security.Cryptography.RSACryptoServiceProvider publicKey = (System.Security.Cryptography.RSACryptoServiceProvider)this.Load().PublicKey.Key;
                return publicKey.VerifyData(Encoding.UTF8.GetBytes("x"), new System.Security.Cryptography.SHA256CryptoServiceProvider(), Convert.FromBase64String(seal));
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>The certificate as .NET reads it, for checking seals with its public key.</summary>
        public System.Security.Cryptography.X509Certificates.X509Certificate2 Load()
        {
            return new System.Security.Cryptography.X509Certificates.X509Certificate2(this.CertificateFile);
        }
    }
}
