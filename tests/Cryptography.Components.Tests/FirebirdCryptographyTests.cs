using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using Cryptography.Components;
using Cryptography.Entities;
using Cryptography.Enums;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Cryptography.Components.Tests
{
    public class FirebirdCryptographyTests
    {
        private static string Import(TestCertificate csd, out CertificateInfo info)
        {
            return csd.Import(out info);
        }

        private static bool Verifies(TestCertificate csd, string data, string seal, HashAlgorithm hash)
        {
            RSACryptoServiceProvider publicKey = (RSACryptoServiceProvider)csd.Load().PublicKey.Key;
            return publicKey.VerifyData(Encoding.UTF8.GetBytes(data), hash, Convert.FromBase64String(seal));
        }

        [Fact]
        public void CsdKeyIsImportedAndSignsWithSha256()
        {
            DateTime notAfter = DateTime.Now.AddYears(1);
            TestCertificate csd = new TestCertificate(2048, "30001000000400002434", notAfter);
            CertificateInfo info;
            string keyFile = Import(csd, out info);

            Assert.Equal("30001000000400002434", info.SerialNumber);
            Assert.Equal(2048, info.PrivateKeyLength);
            Assert.Equal(Convert.ToBase64String(csd.Load().GetRawCertData()), info.Data);
            Assert.NotNull(info.PfxFile);

            FirebirdCryptography cryptography = new FirebirdCryptography { PrivateKeySize = info.PrivateKeyLength };
            string chain = "||3.3|A|15|2020-01-01T10:00:00|AAA010101AAA||";
            string seal = cryptography.EncryptDataSHA256(chain, keyFile);
            Assert.True(Verifies(csd, chain, seal, new SHA256CryptoServiceProvider()));
            Assert.False(Verifies(csd, chain + "x", seal, new SHA256CryptoServiceProvider()));

            Assert.EndsWith("30001000000400002434", cryptography.GetNoCertificate(keyFile));
            Assert.Equal(csd.Load().NotAfter, cryptography.GetDateOfExpiry(keyFile));
        }

        [Fact]
        public void SmallKeySignsWithSha1AndMd5()
        {
            TestCertificate csd = new TestCertificate(1024, "00001000000100000801", DateTime.Now.AddYears(1));
            CertificateInfo info;
            string keyFile = Import(csd, out info);
            Assert.Equal(1024, info.PrivateKeyLength);

            FirebirdCryptography cryptography = new FirebirdCryptography();
            string chain = "||2.2|A|15|2010-06-01T10:00:00|AAA010101AAA||";
            Assert.True(Verifies(csd, chain, cryptography.EncryptDataSHA1(chain, keyFile), new SHA1CryptoServiceProvider()));
            Assert.True(Verifies(csd, chain, cryptography.EncryptData(chain, keyFile), new MD5CryptoServiceProvider()));
        }

        [Fact]
        public void ImportReportsWhyItFails()
        {
            TestCertificate csd = new TestCertificate(1024, "30001000000400002435", DateTime.Now.AddYears(1));
            TestCertificate other = new TestCertificate(1024, "30001000000400002436", DateTime.Now.AddYears(1));
            FirebirdCryptography cryptography = new FirebirdCryptography();

            Assert.Equal(CertificateInfoState.FileNotFound,
                cryptography.ExtractAndEncryptPrivateKeyEx(Path.Combine(csd.Folder, "none.key"), TestCertificate.Password, csd.CertificateFile, null).State);
            Assert.Equal(CertificateInfoState.InvalidPrivateKeyPassword,
                cryptography.ExtractAndEncryptPrivateKeyEx(csd.KeyFile, "wrong", csd.CertificateFile, null).State);
            Assert.Equal(CertificateInfoState.InvalidPrivateKeyFile,
                cryptography.ExtractAndEncryptPrivateKeyEx(other.KeyFile, TestCertificate.Password, csd.CertificateFile, null).State);
            Assert.Equal(CertificateInfoState.InvalidFile,
                cryptography.ExtractAndEncryptPrivateKeyEx(csd.KeyFile, TestCertificate.Password, csd.KeyFile, null).State);
        }
    }
}
