using System;
using System.Runtime.InteropServices;

namespace Cryptography.Components
{
    /// <summary>
    /// The crypt32.dll and advapi32.dll functions that GetPublicKeyFromX509Certificate calls.
    /// </summary>
    internal static class Crypt32
    {
        [DllImport("crypt32.dll", SetLastError = true)]
        public static extern IntPtr CertCreateCertificateContext(uint dwCertEncodingType, byte[] pbCertEncoded, int cbCertEncoded);

        [DllImport("crypt32.dll", SetLastError = true)]
        public static extern bool CertFreeCertificateContext(int pCertContext);

        [DllImport("advapi32.dll", CharSet = CharSet.Unicode, SetLastError = true)]
        public static extern bool CryptAcquireContextW(ref uint phProv, string pszContainer, string pszProvider, uint dwProvType, uint dwFlags);

        [DllImport("crypt32.dll", SetLastError = true)]
        public static extern bool CryptImportPublicKeyInfo(uint hCryptProv, uint dwCertEncodingType, IntPtr pInfo, ref uint phKey);

        [DllImport("advapi32.dll", SetLastError = true)]
        public static extern bool CryptExportKey(uint hKey, uint hExpKey, uint dwBlobType, uint dwFlags, uint pbData, ref uint pdwDataLen);

        [DllImport("advapi32.dll", SetLastError = true)]
        public static extern bool CryptReleaseContext(uint hProv, uint dwFlags);
    }
}
