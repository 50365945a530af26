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
    }
}
