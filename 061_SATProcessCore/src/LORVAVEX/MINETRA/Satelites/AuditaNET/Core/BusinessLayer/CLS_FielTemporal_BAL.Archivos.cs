using System.Data;
using System.Security.Cryptography.X509Certificates;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using SATProcessCore.DataLayer.Books;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The FIEL windows' reads (AuditaNET's Certificados\xANCE100010 and xANCE110010), written from their callers: the
    /// book's rows for the grid, and the validity of a certificate file that is about to be saved.
    /// </summary>
    public partial class CLS_FielTemporal_BAL
    {
        /// <summary>The FIEL book's rows (its columns as CLS_FielTemporalInfo.FieldNames), newest first.</summary>
        public DataTable GetData()
        {
            return new CLS_BookTable(BookName, ConnectionString ?? string.Empty).Select(orderBy: "NUM_DOC DESC");
        }

        /// <summary>
        /// The FIEL of the record Id as the files on disk give it: the paths and password handed in, and the validity
        /// of the certificate (.cer) file.
        /// </summary>
        public CLS_FielTemporalInfo GetFIELInfoByTempFile(int Id, string CertificateFile, string KeyFile, string Password)
        {
            X509Certificate2 certificate = new X509Certificate2(CertificateFile);
            return new CLS_FielTemporalInfo
            {
                Id = Id, RutaCertificado = CertificateFile, RutaKey = KeyFile, ClavePrivada = Password,
                ValidoDe = certificate.NotBefore, ValidoHasta = certificate.NotAfter
            };
        }
    }
}
