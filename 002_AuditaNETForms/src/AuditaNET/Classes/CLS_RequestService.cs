using System;
using System.Xml.Linq;
using LORVAVEX.EVRERA.BusinessLayer;

namespace AuditaNET.Classes
{
    /// <summary>
    /// The program's client of the request service, written from its callers: the Core client, and the package and
    /// download calls its web-service windows make.
    /// </summary>
    public class CLS_RequestService : LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_RequestService
    {
        public CLS_RequestService()
        {
        }

        public CLS_RequestService(string EstuderConnectionString) : base(EstuderConnectionString)
        {
        }

        public XDocument GetPackageBackSAT(XDocument Call) => Send("GetPackageBackSAT", Call, null);

        public XDocument SaveRecordPackageSAT(XDocument Call) => Send("SaveRecordPackageSAT", Call, null);

        public XDocument FindDownloadsSAT(XDocument Call) => Send("FindDownloadsSAT", Call, null);

        /// <summary>
        /// The package the server keeps (its Base64 Package attribute); Message gets the server's comments.
        /// </summary>
        public byte[] GetFilePackageBackSAT(XDocument Call, ref string Message)
        {
            XDocument answer = Send("GetFilePackageBackSAT", Call, null);
            Message = GetValueAttrib(answer, "Response", "Answer", "Result", "Comments");
            string package = GetValueAttrib(answer, "Response", "Answer", "Result", "Package");
            return string.IsNullOrEmpty(package) ? null : Convert.FromBase64String(package);
        }

        /// <summary>A value of the server's entities, encrypted as the programs encrypt single values.</summary>
        public static string DecryptContent(string Content)
        {
            return CLS_Encryption.Decrypt(Content);
        }

        /// <summary>
        /// Whether the company's RFC has the metadata analysis by web service: the service keeps it as a client (false
        /// when the service does not answer).
        /// </summary>
        public static bool CanUseAnalysisByWS(string RFC)
        {
            return CanBackupOnServer(RFC);
        }
    }
}
