using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The SAT book's reports that the company's report window (AuditaNET's Dalnolio\xCHK100010) gets or creates for a
    /// project, under the names it calls them by: each is the generic report of the base class (Guardata.Core's
    /// gMaestra business class) over the SAT book's fields, as the installer (ChkAuditaNET) creates it; the payroll
    /// receipts imported from the SAT are the SAT receipts' report. Each returns the report's Id.
    /// </summary>
    public partial class CLS_gMaestraSAT_BAL
    {
        private const int SatelliteSAT = 1;

        public int GetOrCreateReportReporteFacturaResumen()
        {
            return GetOrCreateGetReporteFacturasResumen(SatelliteSAT, new CLS_gMaestraSATFieldNames(), new CLS_gComprobanteSATFieldNames());
        }

        public int GetOrCreateReportReporteFacturaDetallado()
        {
            return GetOrCreateGetReporteFacturasDetallado(SatelliteSAT, new CLS_gMaestraSATFieldNames(), new CLS_gComprobanteSATFieldNames(), new CLS_gComprobanteDetalleSATFieldNames());
        }

        public int GetOrCreateReportReporteVentasxCliente()
        {
            return GetOrCreateGetReporteGetVentasCliente_100(SatelliteSAT, new CLS_gMaestraSATFieldNames(), new CLS_gComprobanteSATFieldNames());
        }

        public int GetOrCreateReportReporteVentasxProducto()
        {
            return GetOrCreateGetReporteGetVentasProducto_100(SatelliteSAT, new CLS_gMaestraSATFieldNames());
        }

        public int GetOrCreateReportReporteComprasxProveedor()
        {
            return GetOrCreateGetReporteGetComprasProveedor_100(SatelliteSAT, new CLS_gMaestraSATFieldNames(), new CLS_gComprobanteSATFieldNames());
        }

        public int GetOrCreateReportReporteComprasxProducto()
        {
            return GetOrCreateGetReporteGetComprasProducto_100(SatelliteSAT, new CLS_gMaestraSATFieldNames(), new CLS_gComprobanteSATFieldNames(), new CLS_gComprobanteDetalleSATFieldNames());
        }

        public int GetOrCreateReportReporteFacturasDuplicadas()
        {
            return GetOrCreateGetReporteGetFacturasDuplicadas(SatelliteSAT, new CLS_gMaestraSATFieldNames());
        }

        public int GetOrCreateReportReporteRecibosDuplicados()
        {
            return GetOrCreateGetGenericRecibosDuplicados(SatelliteSAT, new CLS_gMaestraSATFieldNames(), new CLS_gComprobanteSATFieldNames(), new CLS_RecbioSATFieldNames());
        }

        public int GetOrCreateReportReporteNominasImportadasSAT()
        {
            return new CLS_ReciboSAT_BAL().GetOrCreateReportReporteNominasImportadasSAT();
        }

        /// <summary>The payroll receipts: Guardata.Core's generic payroll report over the SAT books.</summary>
        public int GetOrCreateReportReporteRecibosNomina()
        {
            return GetOrCreateGetGenericGetNomina(SatelliteSAT, new CLS_gMaestraSATFieldNames(), new CLS_gComprobanteSATFieldNames(), new CLS_RecbioSATFieldNames());
        }

        /// <summary>The payroll receipts in detail: Guardata.Core's generic payroll workbook report.</summary>
        public int GetOrCreateReportReporteRecibosdeNominaDetallado()
        {
            return GetOrCreateGetGenericGetNominaExcel(SatelliteSAT, new CLS_gMaestraSATFieldNames(), new CLS_gComprobanteSATFieldNames(), new CLS_RecbioSATFieldNames());
        }

        /// <summary>The third payroll report: Guardata.Core's generic payroll workbook report by RFC.</summary>
        public int GetOrCreateReportReporteNomina3()
        {
            return GetOrCreateGetGenericGetNominaExcelRFC(SatelliteSAT, new CLS_gMaestraSATFieldNames(), new CLS_gComprobanteSATFieldNames(), new CLS_RecbioSATFieldNames());
        }

        /// <summary>The payments in detail: Guardata.Core's generic payments report.</summary>
        public int GetOrCreateReportReportePagosDetallado()
        {
            return GetOrCreateGetGenericPayments(SatelliteSAT);
        }

        /// <summary>The payroll receipts imported into the company's receipts book (the SAT's have their own report).</summary>
        public int GetOrCreateReportReporteNominasImportadas()
        {
            return GetOrCreateSQLReport("NominasImportadas", "Nóminas importadas.", Facturak.Business.CLS_ReciboBAL.m_BookName,
                                        "SELECT * FROM {0} WHERE NUM_DOC > 0");
        }

        /// <summary>The SAT download requests, by the RFC that made them.</summary>
        public int GetOrCreateReportReporteHistorialdeSolicitudesXUsuario()
        {
            return GetOrCreateSQLReport("HistorialdeSolicitudesXUsuario", "Historial de solicitudes por usuario.", DataLayer.SATWSProcess.CLS_Solicitud_DAL.BookName,
                                        "SELECT RFCSolicitante, FechaSolicitud, IdSolicitud, TipoSolicitud, FechaInicial, FechaFinal, EstatusAuditaNET, Mensaje FROM {0} WHERE NUM_DOC > 0 ORDER BY RFCSolicitante, FechaSolicitud");
        }

        /// <summary>A report of one SQL statement over a book's header table ({0} in the statement), created once and
        /// refreshed while the report lets the installer update it; returns its Id.</summary>
        internal static int GetOrCreateSQLReport(string reportName, string description, string bookName, string statement)
        {
            string tableName = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(bookName);
            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();
            reportInfo.Name = reportName;
            reportInfo.Description = description;
            reportInfo.ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = string.Format(statement, tableName);
            int currentReportId = 0;
            if (reportInfo.ActualizarPorChk)
                currentReportId = reportBAL.Save(reportInfo, new System.Collections.Generic.List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo>());
            if (reportInfo.Id > 0)
                currentReportId = reportInfo.Id;
            return currentReportId;
        }
    }
}
