/*
 * Lists one CFDI found missing during a reconciliation: the date, the issuer and receiver RFCs,
 * the UUID, the integer location it came from, and the invoice type. FieldNames holds the column
 * names and FormField holds the display labels.
 */
using System;

namespace SATProcessCore.EntityObjects.SATProcess
{
    public class CLS_CFDIsFaltantesInfo
    {
        public int Id { get; set; }
        public DateTime Fecha { get; set; }
        public string RFCEmisor { get; set; }
        public string RFCReceptor { get; set; }
        public string UUID { get; set; }
        /// <summary>
        /// Ubicacion is an integer, and its FormField label is Origen.
        /// </summary>
        public int Ubicacion { get; set; }
        public eInvoiceType TipoComprobante { get; set; }

        public class FieldNames
        {
            public const string Id = "NUM_DOC";
            public const string Fecha = "Fecha";
            public const string RFCEmisor = "RFCEmisor";
            public const string RFCReceptor = "RFCReceptor";
            public const string UUID = "UUID";
            public const string Ubicacion = "Ubicacion";
            public const string TipoComprobante = "TipoComprobante";
        }

        /// <summary>
        /// The display labels differ from the column names for Id, the two RFC fields and
        /// Ubicacion.
        /// </summary>
        public class FormField
        {
            public const string Id = "ID";
            public const string Fecha = "Fecha";
            public const string RFCEmisor = "RFC Emisor";
            public const string RFCReceptor = "RFC Receptor";
            public const string UUID = "UUID";
            public const string Ubicacion = "Origen";
            public const string TipoComprobante = "TipoComprobante";
        }
    }
}
