using System;
using SATProcessCore.BusinessLayer.DownloadCenter.Interfaces;
using SATProcessCore.EntityObjects.DownloadCenter;

namespace SATProcessCore.BusinessLayer.DownloadCenter
{
    /// <summary>
    /// Downloads the documents of a scheduled document that do not go through the SAT bulk
    /// download service (compliance opinion and tax status certificate) for one company.
    /// </summary>
    public class CLS_DownloadDocuments_BAL : IDownloadDocuments
    {
        /// <summary>
        /// Seconds the SAT portal is given to answer.
        /// </summary>
        private const int TimeOut = 120;

        public string ConnectionString { get; set; }

        public void DownloadDocuments(CLS_SchedulingDocument_Info SchedulingDocument, CLS_SchedulingCompanies_Info Company, CLS_DownloadCenterTemplateFields_Info DownloadCenterTemplateFieldsInfo)
        {
            switch (SchedulingDocument.DocumentKey)
            {
                case "CD_OPINION_DE_CUMPLIMIENTO":
                    OpinionCumplimiento(Company.Rfc, Company.CompanyId, TimeOut);
                    break;
                case "CD_SITUACION_FISCAL":
                    ConstanciaSituacionFiscal(Company.Rfc, Company.CompanyId, TimeOut);
                    break;
                default:
                    throw new NotSupportedException(string.Format("DownloadDocuments: el documento {0} no se descarga por esta vía", SchedulingDocument.DocumentKey));
            }
        }

        /// <summary>
        /// The certificate is issued by the SAT portal, which this build cannot reach.
        /// </summary>
        public void ConstanciaSituacionFiscal(string RFC, int Id, int TimeOut)
        {
            throw new NotSupportedException(string.Format("ConstanciaSituacionFiscal: el portal del SAT no está disponible ({0})", RFC));
        }

        /// <summary>
        /// The opinion is issued by the SAT portal, which this build cannot reach.
        /// </summary>
        public void OpinionCumplimiento(string RFC, int Id, int TimeOut)
        {
            throw new NotSupportedException(string.Format("OpinionCumplimiento: el portal del SAT no está disponible ({0})", RFC));
        }
    }
}
