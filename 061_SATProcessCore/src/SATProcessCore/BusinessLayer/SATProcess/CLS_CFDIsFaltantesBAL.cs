using System;
using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using SATProcessCore.DataLayer.Books;
using SATProcessCore.DataLayer.SATProcess;
using SATProcessCore.EntityObjects.SATProcess;

namespace SATProcessCore.BusinessLayer.SATProcess
{
    /// <summary>
    /// CFDI whose metadata was downloaded but whose XML is missing, over CLS_CFDIsFaltantesDAL.
    /// </summary>
    public class CLS_CFDIsFaltantesBAL
    {
        private readonly string TemplateVersion = "1.0.0.1";
        private readonly CLS_CFDIsFaltantesDAL CFDIsFaltantesDAL;
        private readonly string ConnectionString;

        public CLS_CFDIsFaltantesBAL(string ConnectionString = "")
        {
            CFDIsFaltantesDAL = new CLS_CFDIsFaltantesDAL(ConnectionString);
            this.ConnectionString = string.IsNullOrWhiteSpace(ConnectionString) ? LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString : ConnectionString;
        }

        public void CreateStoredProcedure_usp_CFDIsFaltantes()
        {
            CFDIsFaltantesDAL.CreateStoredProcedure_usp_CFDIsFaltantes(ConnectionString);
        }

        public void CreateStoredProcedure_SP_MissingCFDIsByTypeOfReceipt()
        {
            CFDIsFaltantesDAL.CreateStoredProcedure_SP_MissingCFDIsByTypeOfReceipt(ConnectionString);
        }

        public string ImportarCFDIsFaltantes(DateTime FechaInicio, DateTime FechaFinal, string CompaniaRFC, string connection_string, int ProjectId = 0)
        {
            return CFDIsFaltantesDAL.ImportarCFDIsFaltantes(FechaInicio, FechaFinal, CompaniaRFC, connection_string, ProjectId);
        }

        public string ImportarCFDIsFaltantesPorTipoComprobante(DateTime FechaInicio, DateTime FechaFinal, string CompaniaRFC, eInvoiceType TipoComprobante, int ProjectId = 0)
        {
            return CFDIsFaltantesDAL.ImportarCFDIsFaltantesPorTipoComprobante(FechaInicio, FechaFinal, CompaniaRFC, TipoComprobante, ProjectId);
        }

        public List<CLS_CFDIsFaltantesInfo> GetMissingUUIDs(DateTime startDate, DateTime endDate)
        {
            return CFDIsFaltantesDAL.GetMissingUUIDs(startDate, endDate);
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, CLS_CFDIsFaltantesDAL.BookName, TemplateVersion, typeof(CLS_CFDIsFaltantesInfo));
        }
    }
}
