/*
 * Flat record of one invoice's historical metadata: UUID, issuer, receiver, PAC RFC, dates,
 * amount, effect and status. FieldNames names the stored columns.
 */
using System;

namespace SATProcessCore.EntityObjects.Historics
{
    public class CLS_MetadatosHistoricos_Info
    {
        public class FieldNames
        {
            public const string ID = "NUM_DOC";
            public const string UUID = "UUID";
            public const string RFCEmisor = "RFCEmisor";
            public const string NombreEmisor = "NombreEmisor";
            public const string RFCReceptor = "RFCReceptor";
            public const string NombreReceptor = "NombreReceptor";
            public const string RFCPAC = "RFCPAC";
            /// <summary>
            /// The column is FechaCertificacionSAT while the property is FechaCertificacion, so
            /// mapping code has to use this constant rather than the property name.
            /// </summary>
            public const string FechaCertificacionSAT = "FechaCertificacionSAT";
            public const string FechaEmision = "FechaEmision";
            public const string Monto = "Monto";
            public const string EfectoComprobante = "EfectoComprobante";
            public const string Estatus = "Estatus";
            public const string FechaCancelacion = "FechaCancelacion";
        }

        public int ID { get; set; }
        public string UUID { get; set; }
        public string RFCEmisor { get; set; }
        public string NombreEmisor { get; set; }
        public string RFCReceptor { get; set; }
        public string NombreReceptor { get; set; }
        public string RFCPAC { get; set; }
        public DateTime FechaCertificacion { get; set; }
        public DateTime FechaEmision { get; set; }
        /// <summary>
        /// Monto, EfectoComprobante and Estatus stay raw strings; nothing here parses them into
        /// numbers or enums.
        /// </summary>
        public string Monto { get; set; }
        public string EfectoComprobante { get; set; }
        public string Estatus { get; set; }
        /// <summary>
        /// FechaCancelacion is a non-nullable DateTime, so an unset value reads as
        /// DateTime.MinValue.
        /// </summary>
        public DateTime FechaCancelacion { get; set; }

        public CLS_MetadatosHistoricos_Info() { }
    }
}
