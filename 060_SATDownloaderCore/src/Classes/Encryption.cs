using LORVAVEX.EVRERA.BusinessLayer;

namespace SATDownloaderCore.Classes
{
    /// <summary>
    /// The .sys files and the password table are written by the base library, so their values are
    /// read back with its encryption: Encrypt/Decrypt per value, AES256 for whole files, and the
    /// two password formats of Funciones.Decodifica_.
    /// </summary>
    internal static class Encryption
    {
        public static string Encrypt(string value)
        {
            return CLS_Encryption.Encrypt(value);
        }

        public static string Decrypt(string value)
        {
            return CLS_Encryption.Decrypt(value);
        }

        public static string DecryptAES(string value)
        {
            return CLS_Encryption.AES256_Decrypt(value);
        }

        public static string DecryptReverse(string value)
        {
            return LORVAVEX.EVRERA.Funciones.Decodifica_(value);
        }
    }
}
