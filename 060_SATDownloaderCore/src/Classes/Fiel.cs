/*
 * Reads three values tied to the Aud_FielTemporal row with the highest positive NUM_DOC from the
 * project database and writes them as files into a folder. A text column becomes FIEL.pwd, and two
 * binary uploads from dbFilesUploaded become FIEL.cer and FIEL.key. DownloadLocal first creates
 * the folder, then writes the password, certificate and key in that order, replacing any file of
 * the same name. The SQLFunctions instance passed in decides which database is read.
 */
using System.IO;

namespace SATDownloaderCore.Classes
{
    public class Fiel
    {
        private readonly SQLFunctions _sqlFunctions;

        public Fiel(SQLFunctions sqlFunctions)
        {
            _sqlFunctions = sqlFunctions;
        }

        private const string _cerFileName = "FIEL.cer";
        private const string _keyFileName = "FIEL.key";
        private const string _passFileName = "FIEL.pwd";
        public void DownloadLocal(string path)
        {
            VerifyFolder(path);
            DownloadPassword(path);
            DownloadCer(path);
            DownloadKey(path);
        }

        private static void VerifyFolder(string path)
        {
            if (!Directory.Exists(path)) Directory.CreateDirectory(path);
        }

        private void DownloadPassword(string path)
        {
            var query = "SELECT TOP 1 ClavePrivada FROM Aud_FielTemporal WHERE NUM_DOC > 0 order by NUM_DOC desc;";
            var value = _sqlFunctions.ExecuteScalarOnProject(query);
            // The file name is joined with a literal backslash, so the result is a Windows path,
            // for example C:\fiel plus FIEL.pwd gives C:\fiel\FIEL.pwd.
            var passPath = path + $@"\{_passFileName}";
            if (File.Exists(passPath)) File.Delete(passPath);
            // With no matching row ExecuteScalar returns null, and ToString then throws; a NULL
            // column arrives as DBNull and is written as an empty file.
            File.WriteAllText(passPath, value.ToString());
        }

        private void DownloadCer(string path)
        {
            // The variables are assigned from the row of Aud_FielTemporal with the highest
            // positive NUM_DOC, the same row the password
            // came from.
            var query = "DECLARE @num_doc as int; DECLARE @cve_bloq as int; select TOP 1 @cve_bloq = CVE_BLOQ, @num_doc = NUM_DOC from Aud_FielTemporal WHERE NUM_DOC > 0 order by NUM_DOC desc; select FileData from dbFilesUploaded where Cve_Bloq = @cve_bloq and Enc_Det = @num_doc and Campo = 'RutaCertificado'";
            // The cast passes null through when no upload matches, and WriteAllBytes then throws;
            // a NULL FileData makes the cast itself throw.
            var value = (byte[])_sqlFunctions.ExecuteScalarOnProject(query);
            var cerPath = path + $@"\{_cerFileName}";
            if (File.Exists(cerPath)) File.Delete(cerPath);
            File.WriteAllBytes(cerPath, value);
        }

        private void DownloadKey(string path)
        {
            // The same lookup as the certificate, but it selects the upload stored under Campo
            // 'RutaKey'.
            var query = "DECLARE @num_doc as int; DECLARE @cve_bloq as int; select TOP 1 @cve_bloq = CVE_BLOQ, @num_doc = NUM_DOC from Aud_FielTemporal WHERE NUM_DOC > 0 order by NUM_DOC desc; select FileData from dbFilesUploaded where Cve_Bloq = @cve_bloq and Enc_Det = @num_doc and Campo = 'RutaKey'";
            var value = (byte[])_sqlFunctions.ExecuteScalarOnProject(query);
            var keyPath = path + $@"\{_keyFileName}";
            if (File.Exists(keyPath)) File.Delete(keyPath);
            File.WriteAllBytes(keyPath, value);
        }
    }
}
