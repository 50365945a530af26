using System;
using System.Data;
using System.IO;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Paper;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper
{
    /// <summary>
    /// Business class of Paper's SAP payments book (MaestraSAP), written from AuditaNET's Paper windows: the import of
    /// the SAP text files, the reports, the templates and the deletion by document code, over CLS_Paper_DAL.
    /// </summary>
    public class CLS_Paper_BAL
    {
        private readonly CLS_Paper_DAL PaperDAL = new CLS_Paper_DAL();

        /// <summary>The document number of the row that already holds the SAP records, 0 when none does.</summary>
        public int VerificarUUID(string CfdiNumRegistroSAP, string DocumentCode, string PaymentNumRegistroSAP)
        {
            return PaperDAL.VerificarUUID(CfdiNumRegistroSAP, DocumentCode, PaymentNumRegistroSAP);
        }

        public int Insertar(DataRow Row)
        {
            return PaperDAL.Insert(Row);
        }

        public int Update(DataRow Row, int Id)
        {
            return PaperDAL.Update(Row, Id);
        }

        public DataTable ReportePaper02(string FechaInicial, string FechaFinal, string Status, string Tipo, string CampoFecha, string Incluir, string Excluir, string Inter_Ini, string Inter_Fin)
        {
            return PaperDAL.ReportePaper02(FechaInicial, FechaFinal, Status, Tipo, CampoFecha, Incluir, Excluir, Inter_Ini, Inter_Fin);
        }

        public DataTable GetTempletePaper(string BookNameTempletes)
        {
            return PaperDAL.GetTempletePaper(BookNameTempletes);
        }

        public int EliminarSAPbyIntervalosDocumentCode(string FechaInicial, string FechaFinal, string DocumentoCode)
        {
            return PaperDAL.EliminarSAPbyIntervalosDocumentCode(FechaInicial, FechaFinal, DocumentoCode);
        }

        public DataTable GetSAPbyIntervalosDocumentCode(string FechaInicial, string FechaFinal, string DocumentoCode)
        {
            return PaperDAL.GetSAPbyIntervalosDocumentCode(FechaInicial, FechaFinal, DocumentoCode);
        }

        /// <summary>
        /// Moves a read file into the folder "&lt;Tipo&gt;_yyyyMMdd" of today under OutputDirectory, replacing a file of the
        /// same name there. A file that is no longer in its place (already moved) is left alone.
        /// </summary>
        public void MoverArchivos(string OutputDirectory, string FullFileName, string Tipo)
        {
            if (string.IsNullOrWhiteSpace(OutputDirectory) || string.IsNullOrEmpty(FullFileName) || !File.Exists(FullFileName))
                return;
            string destinationFolder = Path.Combine(OutputDirectory, Tipo + "_" + DateTime.Today.ToString("yyyyMMdd"));
            Directory.CreateDirectory(destinationFolder);
            string destination = Path.Combine(destinationFolder, Path.GetFileName(FullFileName));
            if (File.Exists(destination))
                File.Delete(destination);
            File.Move(FullFileName, destination);
        }
    }
}
