namespace Cryptography.Enums
{
    public enum CertificateInfoState
    {
        Successful,
        FileNotFound,
        InvalidFile,
        InvalidPrivateKeyFile,
        InvalidSatPath,
        CantGetSerialFromFile,
        CantExtractPrivateKey,
        InvalidPrivateKeyPassword,
        CantReadFileContent
    }
}
