/*
 * Carries the same CFDI metadata fields as CLS_MetadatoSAT_Info, under the same column names. It
 * keys each record by UUID and stores dates as DateTime and the amount as text.
 */
using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess
{
    public class CLS_PHPMetadatos_Info
    {
        public int Id { get; set; }
        public string UUID { get; set; }
        public string RFCEmisor { get; set; }
        public string NombreEmisor { get; set; }
        public string RfcReceptor { get; set; }
        public string NombreReceptor { get; set; }
        public string RfcPac { get; set; }
        public DateTime FechaCertificacion { get; set; }
        public DateTime FechaEmision { get; set; }
        /// <summary>
        /// Monto is text, not a number, so sums or comparisons need parsing first.
        /// </summary>
        public string Monto { get; set; }
        public string EfectoComprobante { get; set; }
        public string Estatus { get; set; }
        /// <summary>
        /// An unset FechaCancelacion reads as DateTime.MinValue, because the type cannot hold null.
        /// </summary>
        public DateTime FechaCancelacion { get; set; }
        public class FieldNames
        {
            public const string Id = "NUM_DOC";
            public const string UUID = "UUID";
            public const string RFCEmisor = "RFCEmisor";
            public const string NombreEmisor = "NombreEmisor";
            public const string RfcReceptor = "RfcReceptor";
            public const string NombreReceptor = "NombreReceptor";
            public const string RfcPac = "RfcPac";
            /// <summary>
            /// Both the constant and its value end in "Sat", unlike the property
            /// FechaCertificacion.
            /// </summary>
            public const string FechaCertificacionSat = "FechaCertificacionSat";
            public const string FechaEmision = "FechaEmision";
            public const string Monto = "Monto";
            public const string EfectoComprobante = "EfectoComprobante";
            public const string Estatus = "Estatus";
            public const string FechaCancelacion = "FechaCancelacion";
            /// <summary>
            /// This constant has no property behind it in the class; it only names a column.
            /// </summary>
            public const string IdSolicitudUsuario = "IdSolicitudUsuario"; 
        }
    }
}
