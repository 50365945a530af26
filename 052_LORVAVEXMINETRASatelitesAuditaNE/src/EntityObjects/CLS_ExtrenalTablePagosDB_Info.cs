using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    /// <summary>
    /// One row of supplier payment data read from an external table. Every column is held as text,
    /// including dates, amounts, exchange rates and flags, so callers parse and validate values
    /// themselves; a null means the column was absent or empty.
    /// </summary>
    public class CLS_ExtrenalTablePagosDB_Info
    {
        /// <summary>
        /// Property names match the FieldName constants below one to one, including the spelling of
        /// RazonSocialProveesdor, so renaming a property without changing its constant breaks the
        /// column mapping.
        /// </summary>
        public string id { get; set; }
        public string Version { get; set; }
        public string RFCEmisor { get; set; }
        public string Origencomprobante { get; set; }
        public string tipoComprobante { get; set; }
        public string IdDocumentoPago { get; set; }
        public string SeriePago { get; set; }
        public string FolioPago { get; set; }
        public string UUIDPago { get; set; }
        public string ClaveProveedor { get; set; }
        public string RFCProveedor { get; set; }
        public string RazonSocialProveesdor { get; set; }
        public string FechaPago { get; set; }
        public string Moneda { get; set; }
        public string TipoCambio { get; set; }
        /// <summary>
        /// MontoPago is the total of the payment document, while ImportePagado below is the part
        /// applied to one invoice; both stay strings and are not checked against each other here.
        /// </summary>
        public string MontoPago { get; set; }
        public string FechaRegistro { get; set; }
        public string SerieFactura { get; set; }
        public string FolioFactura { get; set; }
        public string UUIDFacturacion { get; set; }
        public string FechaFacturacion { get; set; }
        /// <summary>
        /// MonedaDR and TipoCambioDR describe the currency of the paid invoice, which can differ
        /// from Moneda and TipoCambio of the payment itself.
        /// </summary>
        public string MonedaDR { get; set; }
        public string TipoCambioDR { get; set; }
        public string Parcialidad { get; set; }
        public string ImporteFactura { get; set; }
        public string ImportePagado { get; set; }
        public string SaldoFactura { get; set; }
        public string Departamento { get; set; }
        public string ReferenciaERP { get; set; }
        public string MetodoPago { get; set; }
        public string Observaciones { get; set; }
        /// <summary>
        /// Procesado marks whether the row has already been handled; its accepted values are
        /// decided by the code that reads and writes the table.
        /// </summary>
        public string Procesado { get; set; }


        /// <summary>
        /// Field Names
        /// </summary>
        public class FieldName
        {
            /// <summary>
            /// id Field Name
            /// </summary>
            public const string id = "id";
            /// <summary>
            /// Version Field Name
            /// </summary>
            public const string Version = "Version";
            /// <summary>
            /// RFCEmisor Field Name
            /// </summary>
            public const string RFCEmisor = "RFCEmisor";
            /// <summary>
            /// OrigencomprobanteField Name
            /// </summary>
            public const string Origencomprobante = "Origencomprobante";
            /// <summary>
            /// tipoComprobanteField Name
            /// </summary>
            public const string tipoComprobante = "tipoComprobante";
            /// <summary>
            /// IdDocumentoPago Field Name
            /// </summary>
            public const string IdDocumentoPago = "IdDocumentoPago";
            /// <summary>
            /// SeriePagoField Name
            /// </summary>
            public const string SeriePago = "SeriePago";
            /// <summary>
            /// FolioPagoField Name
            /// </summary>
            public const string FolioPago = "FolioPago";
            /// <summary>
            /// UUIDPago Field Name
            /// </summary>
            public const string UUIDPago = "UUIDPago";
            /// <summary>
            /// ClaveProveedor Field Name
            /// </summary>
            public const string ClaveProveedor = "ClaveProveedor";
            /// <summary>
            /// RFCProveedor Field Name
            /// </summary>
            public const string RFCProveedor = "RFCProveedor";
            /// <summary>
            /// RazonSocialProveesdor Field Name
            /// </summary>
            public const string RazonSocialProveesdor = "RazonSocialProveesdor";
            /// <summary>
            /// FechaPago Field Name
            /// </summary>
            public const string FechaPago = "FechaPago";
            /// <summary>
            /// Moneda Field Name
            /// </summary>
            public const string Moneda = "Moneda";
            /// <summary>
            /// TipoCambio Field Name
            /// </summary>
            public const string TipoCambio = "TipoCambio";
            /// <summary>
            /// MontoPago Field Name
            /// </summary>
            public const string MontoPago = "MontoPago";
            /// <summary>
            /// FechaRegistro Field Name
            /// </summary>
            public const string FechaRegistro = "FechaRegistro";
            /// <summary>
            /// SerieFactura Field Name
            /// </summary>
            public const string SerieFactura = "SerieFactura";
            /// <summary>
            /// FolioFactura Field Name
            /// </summary>
            public const string FolioFactura = "FolioFactura";
            /// <summary>
            /// UUIDFacturacion Field Name
            /// </summary>
            public const string UUIDFacturacion = "UUIDFacturacion";
            /// <summary>
            /// FechaFacturacion Field Name
            /// </summary>
            public const string FechaFacturacion = "FechaFacturacion";
            /// <summary>
            /// MonedaDR Field Name
            /// </summary>
            public const string MonedaDR = "MonedaDR";
            /// <summary>
            /// TipoCambioDR Field Name
            /// </summary>
            public const string TipoCambioDR = "TipoCambioDR";
            /// <summary>
            /// Parcialidad Field Name
            /// </summary>
            public const string Parcialidad = "Parcialidad";
            /// <summary>
            /// ImporteFactura Field Name
            /// </summary>
            public const string ImporteFactura = "ImporteFactura";
            /// <summary>
            /// ImportePagado Field Name
            /// </summary>
            public const string ImportePagado = "ImportePagado";
            /// <summary>
            /// SaldoFactura Field Name
            /// </summary>
            public const string SaldoFactura = "SaldoFactura";
            /// <summary>
            /// Departamento Field Name
            /// </summary>
            public const string Departamento = "Departamento";
            /// <summary>
            /// ReferenciaERP Field Name
            /// </summary>
            public const string ReferenciaERP = "ReferenciaERP";
            /// <summary>
            /// MetodoPago Field Name
            /// </summary>
            public const string MetodoPago = "MetodoPago";
            /// <summary>
            /// Observaciones Field Name
            /// </summary>
            public const string Observaciones = "Observaciones";
            /// <summary>
            /// Procesado Field Name
            /// </summary>
            public const string Procesado = "Procesado";            
        }

    }
}
