/*
 * Holds one entry of the cancelled-invoice log. It records the issuer and receiver RFCs and
 * business names, the voucher type, series, folio, UUID and total, and the issue, stamping and
 * cancellation dates. It also records whether the entry was seen, when, and by whom. FieldNames
 * maps each property to its column.
 */
using System;

namespace SATProcessCore.EntityObjects.SATProcess
{
    public class CLS_BitacoraCanceladosSAT_Info
    {
        public int ID { get; set; }
        public string RFCEmisor { get; set; }
        public string RazonSocialEmisor { get; set; }
        public string RFCReceptor { get; set; }
        public string RazonSocialReceptor { get; set; }
        public string TipoComprobante { get; set; }
        public string Serie { get; set; }
        public string Folio { get; set; }
        public string UUID { get; set; }
        /// <summary>
        /// Total is a decimal, so amounts keep exact base-10 cents with no binary rounding.
        /// </summary>
        public decimal Total { get; set; }
        public DateTime FechaEmision { get; set; }
        public DateTime FechaTimbrado { get; set; }
        public DateTime FechaCancelacion { get; set; }
        public bool Visto { get; set; }
        public DateTime FechaVisto { get; set; }
        public string VistoPor { get; set; }

        public class FieldNames
        {
            /// <summary>
            /// ID is stored in the NUM_DOC column; every other constant repeats its property name.
            /// </summary>
            public const string ID = "NUM_DOC";
            public const string RFCEmisor = "RFCEmisor";
            public const string RazonSocialEmisor = "RazonSocialEmisor";
            public const string RFCReceptor = "RFCReceptor";
            public const string RazonSocialReceptor = "RazonSocialReceptor";
            public const string TipoComprobante = "TipoComprobante";
            public const string Serie = "Serie";
            public const string Folio = "Folio";
            public const string UUID = "UUID";
            public const string Total = "Total";
            public const string FechaEmision = "FechaEmision";
            public const string FechaTimbrado = "FechaTimbrado";
            public const string FechaCancelacion = "FechaCancelacion";
            public const string Visto = "Visto";
            public const string FechaVisto = "FechaVisto";
            public const string VistoPor = "VistoPor";
        }
    }
}
