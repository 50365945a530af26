using System.IO;
using System.Security.Cryptography.X509Certificates;
using ConnectorSATCore.EntityObjects;
using Xunit;

namespace ConnectorSATCore.Tests
{
    public class FielTests
    {
        [Fact]
        public void GetPfx_BundlesTheCertificateAndTheDecryptedKeyUnderThePassword()
        {
            var (cer, key) = TestFiel.Create();
            var fiel = new CLS_FIEL_Info { DataCer = cer, DataKey = key, Password = TestFiel.Password, RFC = " aaa010101aaa " };

            CLS_FIEL_Info.PFX pfx = fiel.GetPfx();

            Assert.NotNull(pfx);
            Assert.Equal(TestFiel.Rfc, pfx.RFC);
            var bundle = new X509Certificate2(pfx.DataPfx, TestFiel.Password);
            Assert.True(bundle.HasPrivateKey);
            Assert.Equal(new X509Certificate2(cer).Thumbprint, bundle.Thumbprint);
        }

        [Fact]
        public void GetPfx_WithAWrongPasswordOrNoKeyGivesNull()
        {
            var (cer, key) = TestFiel.Create();

            Assert.Null(new CLS_FIEL_Info { DataCer = cer, DataKey = key, Password = "otra" }.GetPfx());
            Assert.Null(new CLS_FIEL_Info { DataCer = cer, DataKey = null, Password = TestFiel.Password }.GetPfx());
        }

        [Fact]
        public void Pfx_SavedToDiskReadsBackAndDisposeDeletesTheFile()
        {
            var (cer, key) = TestFiel.Create();
            CLS_FIEL_Info.PFX pfx = new CLS_FIEL_Info { DataCer = cer, DataKey = key, Password = TestFiel.Password, RFC = TestFiel.Rfc }.GetPfx();
            byte[] data = pfx.DataPfx;

            pfx.SaveToDisk("990");
            string path = pfx.PfxFilePath;
            Assert.True(File.Exists(path));
            pfx.DataPfx = null;
            Assert.True(pfx.ReadFromDisk());
            Assert.Equal(data, pfx.DataPfx);

            pfx.Dispose();
            Assert.False(File.Exists(path));
        }
    }
}
