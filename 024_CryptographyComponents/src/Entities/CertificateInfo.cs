using System;
using Cryptography.Enums;

namespace Cryptography.Entities
{
    /// <summary>
    /// Result of ExtractAndEncryptPrivateKeyEx: the state of the extraction and, when it
    /// succeeded, the certificate's data, the encrypted key file and the PFX.
    /// </summary>
    public class CertificateInfo
    {
        public CertificateInfoState State { get; set; }

        public string SerialNumber { get; set; }

        public DateTime ValidFrom { get; set; }

        public DateTime ValidTo { get; set; }

        /// <summary>The certificate in Base64.</summary>
        public string Data { get; set; }

        public bool Active { get; set; }

        /// <summary>Path of the encrypted private key file.</summary>
        public string ResultKeyFile { get; set; }

        public byte[] PfxFile { get; set; }

        public int PrivateKeyLength { get; set; }
    }
}
