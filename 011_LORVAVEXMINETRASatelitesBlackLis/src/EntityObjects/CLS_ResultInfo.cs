/*
 * Holds one comprobante's summary: raw XML, folio, serie, UUID, RFC values, total, exchange rate
 * and CFDI version. Amounts are doubles, and there is no FieldNames map.
 */
namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects
{
    public class CLS_ResultInfo {
        #region Properties

        public int Id { get; set; }
        public string XML { get; set; }
        public string Folio { get; set; }
        public string Serie { get; set; }
        public string UUID { get; set; }
        public string RFC { get; set; }
        public string RFCReceptor { get; set; }
        public string RFCEmisor { get; set; }
        public double Total { get; set; }
        public double TipoDeCambio { get; set; }
        public string VersionCFDI { get; set; }

        #endregion
    }
}
