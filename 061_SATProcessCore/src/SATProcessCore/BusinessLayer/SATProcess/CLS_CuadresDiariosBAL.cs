using System;
using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using SATProcessCore.DataLayer.Books;
using SATProcessCore.DataLayer.SATProcess;
using SATProcessCore.EntityObjects.SATProcess;

namespace SATProcessCore.BusinessLayer.SATProcess
{
    /// <summary>
    /// Daily reconciliation of metadata against CFDI, over CLS_CuadresDiariosDAL.
    /// </summary>
    public class CLS_CuadresDiariosBAL
    {
        private readonly string TemplateVersion = "1.0.0.1";
        private readonly CLS_CuadresDiariosDAL CuadresDiariosDAL;

        public string ConnectionString { get; private set; }
        public string BookName { get { return CLS_CuadresDiariosDAL.BookName; } }

        public CLS_CuadresDiariosBAL(string ConnectionString = "")
        {
            CuadresDiariosDAL = new CLS_CuadresDiariosDAL(ConnectionString);
            this.ConnectionString = CuadresDiariosDAL.ConnectionString;
        }

        public void CreateStoredProcedure_usp_CuadresDiariosMetadatosVsCFDIs()
        {
            CuadresDiariosDAL.CreateStoredProcedure_usp_CuadresDiariosMetadatosVsCFDIs(ConnectionString);
        }

        public void CreateStoredProcedure_SP_DailySquaringByTypeOfReceipt()
        {
            CuadresDiariosDAL.CreateStoredProcedure_SP_DailySquaringByTypeOfReceipt(ConnectionString);
        }

        public string ImportarCuadresDiariosMetadatosVsCFDIs(DateTime FechaInicio, DateTime FechaFinal, string CompaniaRFC, string connection_string, int ProjectId = 0)
        {
            return CuadresDiariosDAL.ImportarCuadresDiariosMetadatosVsCFDIs(FechaInicio, FechaFinal, CompaniaRFC, connection_string, ProjectId);
        }

        public string ImportarCuadresDiariosMetadatosVsCFDIsPorTipoComprobante(DateTime FechaInicio, DateTime FechaFinal, string CompaniaRFC, eInvoiceType TipoComprobante, int ProjectId = 0)
        {
            return CuadresDiariosDAL.ImportarCuadresDiariosMetadatosVsCFDIsPorTipoComprobante(FechaInicio, FechaFinal, CompaniaRFC, TipoComprobante, ProjectId);
        }

        public List<CLS_CuadresDiariosInfo> GetDailySquaringsByDates(DateTime startDate, DateTime endDate)
        {
            return CuadresDiariosDAL.GetDailySquaringsByDates(startDate, endDate);
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, CLS_CuadresDiariosDAL.BookName, TemplateVersion, typeof(CLS_CuadresDiariosInfo));
        }
    }
}
