using System.IO;

namespace Cryptography.Configuration
{
    /// <summary>
    /// The openssl program and the temporary files that the key extraction writes.
    /// </summary>
    public class Constants
    {
        public readonly string OPENSSL_EXE = "openssl.exe";
        public readonly string PRIVATE_KEY_FILE = Path.Combine(Path.GetTempPath(), "csd_private.key");
        public readonly string PRIVATE_PEM_FILE = Path.Combine(Path.GetTempPath(), "csd_private.pem");
        public readonly string PRIVATE_TXT_FILE = Path.Combine(Path.GetTempPath(), "csd_private.txt");
        public readonly string PRIVATE_XML_FILE = Path.Combine(Path.GetTempPath(), "csd_private.xml");
        public readonly string PRIVATE_FKEY_FILE = Path.Combine(Path.GetTempPath(), "csd_private.fkey");
        public readonly string CERTIFICATE_FILE = Path.Combine(Path.GetTempPath(), "csd_certificate.cer");
        public readonly string CERTIFICATE_PEM_FILE = Path.Combine(Path.GetTempPath(), "csd_certificate.pem");
        public readonly string CERTIFICATE_PFX_FILE = Path.Combine(Path.GetTempPath(), "csd_certificate.pfx");
    }
}
