using System;
using System.IO;
using System.Text;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Security;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes
{
    /// <summary>
    /// Signs text with the private key of a FIEL (the SAT's encrypted PKCS#8 .key file and its password), written from
    /// its callers: the SAT portal's e.firma login (CLS_SatWebBase) and AuditaNET's electronic accounting and
    /// certificate forms, which put the Base64 signature into the portal's token. The key is read through
    /// BouncyCastle, as CLS_FIEL_Info reads it.
    /// </summary>
    public class CLS_Opensslkey
    {
        /// <summary>
        /// Returns the SHA-256 RSA signature of the UTF-8 text, in Base64.
        /// </summary>
        public string SignString(string KeyPath, string Password, string Text)
        {
            AsymmetricKeyParameter PrivateKey = PrivateKeyFactory.DecryptKey((Password ?? string.Empty).ToCharArray(), new MemoryStream(File.ReadAllBytes(KeyPath)));
            ISigner Signer = SignerUtilities.GetSigner("SHA256withRSA");
            Signer.Init(true, PrivateKey);
            byte[] Data = Encoding.UTF8.GetBytes(Text);
            Signer.BlockUpdate(Data, 0, Data.Length);
            return Convert.ToBase64String(Signer.GenerateSignature());
        }
    }
}
