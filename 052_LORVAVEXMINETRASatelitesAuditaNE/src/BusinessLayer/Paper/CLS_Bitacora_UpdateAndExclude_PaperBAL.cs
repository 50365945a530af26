using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Paper;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper
{
    /// <summary>
    /// The statements of Paper's two logs, written from their caller CLS_Reports_BAL, which registers them as the reports
    /// BitacoradeModificacionesInterfaseSAP and ReporteBitacoraExclusiones with the questions @FHAINI, @FHAFIN (the SAP
    /// registration dates, used when @FXFECHAS is S), @CFDINUM, @PAYMENTNUM (the SAP registration numbers) and @UUID
    /// (empty: any). The changes are the SAP records of MaestraSAP that carry the reason of their change; the exclusions
    /// are the records of the book of excluded complements (ExcluirComplementosPaper).
    /// </summary>
    public class CLS_Bitacora_UpdateAndExclude_PaperBAL
    {
        private const string Columns = "CfdiUUID, CfdiNumRegistroSAP, CfdiFechaRegistroSAP, PaymentUUID, PaymentNumRegistroSAP, "
            + "PaymentFechaRegistroSAP, VendorRFC, VendorName, CfdiMontoTotal, PaymentMontoTotal, MotivoCambio";

        private const string Filters = "Num_Doc > 0"
            + " AND (@FXFECHAS <> 'S' OR CONVERT(DATE, CfdiFechaRegistroSAP) BETWEEN @FHAINI AND @FHAFIN)"
            + " AND (ISNULL(@CFDINUM, '') = '' OR CfdiNumRegistroSAP = @CFDINUM)"
            + " AND (ISNULL(@PAYMENTNUM, '') = '' OR PaymentNumRegistroSAP = @PAYMENTNUM)"
            + " AND (ISNULL(@UUID, '') = '' OR CfdiUUID = @UUID)";

        /// <summary>The SAP records changed, with the reason of the change.</summary>
        public string ScriptsBitacoraModificaciones()
        {
            string Table = new CLS_MAESTRA().GetHeaderTableName(CLS_Paper_DAL.BookName);
            return string.Format("SELECT {0} FROM [{1}] WHERE {2} AND ISNULL(MotivoCambio, '') <> '' ORDER BY CfdiFechaRegistroSAP", Columns, Table, Filters);
        }

        /// <summary>The payment complements excluded from Paper's comparison.</summary>
        public string ScriptsBitacoraExclusiones()
        {
            string Table = new CLS_MAESTRA().GetHeaderTableName("ExcluirComplementosPaper");
            return string.Format("SELECT {0} FROM [{1}] WHERE {2} ORDER BY CfdiFechaRegistroSAP", Columns, Table, Filters);
        }
    }
}
