using System.Data;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Paper;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper
{
    /// <summary>
    /// Business class of Paper's B2B payments book (MaestraB2B), written from AuditaNET's B2B XML import (xANP100014),
    /// over CLS_PaperB2B_DAL; the read files are moved as Paper's SAP files are.
    /// </summary>
    public class CLS_PaperB2B_BAL
    {
        private readonly CLS_PaperB2B_DAL PaperB2BDAL = new CLS_PaperB2B_DAL();

        /// <summary>What the book holds for the CFDI and payment UUIDs (its first column), 0 when it holds neither.</summary>
        public int VerificarUUID(string CFDIUUID, string PAYMENTUUID)
        {
            return PaperB2BDAL.VerificarUUID(CFDIUUID, PAYMENTUUID);
        }

        public int Insertar(DataRow Row)
        {
            return PaperB2BDAL.Insert(Row);
        }

        public void MoverArchivos(string OutputDirectory, string FullFileName, string Tipo)
        {
            new CLS_Paper_BAL().MoverArchivos(OutputDirectory, FullFileName, Tipo);
        }
    }
}
