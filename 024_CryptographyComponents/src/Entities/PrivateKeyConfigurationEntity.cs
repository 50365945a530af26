using System;
using System.Security.Cryptography;

namespace Cryptography.Entities
{
    /// <summary>
    /// The CSD private key as read back from the encrypted key file: the RSA parameters, the
    /// certificate's expiry date and its number.
    /// </summary>
    public class PrivateKeyConfigurationEntity
    {
        public RSAParameters RsaParam { get; set; }

        public DateTime DateOfExpire { get; set; }

        public string NoCertificate { get; set; }
    }
}
