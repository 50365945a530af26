using System;
using Org.BouncyCastle.Asn1.Pkcs;
using Org.BouncyCastle.Asn1.X509;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Crypto.Generators;
using Org.BouncyCastle.Crypto.Operators;
using Org.BouncyCastle.Math;
using Org.BouncyCastle.Pkcs;
using Org.BouncyCastle.Security;
using Org.BouncyCastle.X509;

namespace ConnectorSATCore.Tests
{
    /// <summary>
    /// A self-signed certificate (.cer, DER) and its key as the SAT hands them out: PKCS#8,
    /// encrypted with the password (.key, DER). Made anew for each run.
    /// </summary>
    internal static class TestFiel
    {
        public const string Password = "12345678a";
        public const string Rfc = "AAA010101AAA";

        public static (byte[] Cer, byte[] Key) Create()
        {
            var random = new SecureRandom();
            var generator = new RsaKeyPairGenerator();
            generator.Init(new KeyGenerationParameters(random, 2048));
            AsymmetricCipherKeyPair pair = generator.GenerateKeyPair();

            var name = new X509Name("CN=PRUEBA SA DE CV, O=PRUEBA SA DE CV, SERIALNUMBER=" + Rfc);
            var certificateGenerator = new X509V3CertificateGenerator();
            certificateGenerator.SetSerialNumber(BigInteger.ValueOf(DateTime.UtcNow.Ticks));
            certificateGenerator.SetIssuerDN(name);
            certificateGenerator.SetSubjectDN(name);
            certificateGenerator.SetNotBefore(DateTime.UtcNow.AddDays(-1));
            certificateGenerator.SetNotAfter(DateTime.UtcNow.AddYears(1));
            certificateGenerator.SetPublicKey(pair.Public);
            X509Certificate certificate = certificateGenerator.Generate(new Asn1SignatureFactory("SHA256WITHRSA", pair.Private, random));

            byte[] salt = new byte[8];
            random.NextBytes(salt);
            byte[] key = PrivateKeyFactory.EncryptKey(PkcsObjectIdentifiers.PbeWithShaAnd3KeyTripleDesCbc, Password.ToCharArray(), salt, 2048, pair.Private);
            return (certificate.GetEncoded(), key);
        }
    }
}
