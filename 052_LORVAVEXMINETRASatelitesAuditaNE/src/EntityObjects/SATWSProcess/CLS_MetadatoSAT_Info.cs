/*
 * Holds the metadata of one CFDI identified by UUID: issuer and receiver RFC and name, the
 * certifying party's RFC, certification, issue and cancellation dates, amount, effect and status.
 * FieldNames maps these to column names.
 */
using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess
{
    public class CLS_MetadatoSAT_Info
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
        /// Monto is kept as a string, so any arithmetic needs explicit parsing by the caller.
        /// </summary>
        public string Monto { get; set; }
        public string EfectoComprobante { get; set; }
        public string Estatus { get; set; }
        /// <summary>
        /// FechaCancelacion is a non-nullable DateTime, so a record without a cancellation holds
        /// DateTime.MinValue rather than null.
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
            /// The column for FechaCertificacion is named FechaCertificacionSat, so the constant
            /// and property names differ here.
            /// </summary>
            public const string FechaCertificacionSat = "FechaCertificacionSat";
            public const string FechaEmision = "FechaEmision";
            public const string Monto = "Monto";
            public const string EfectoComprobante = "EfectoComprobante";
            public const string Estatus = "Estatus";
            public const string FechaCancelacion = "FechaCancelacion";
            /// <summary>
            /// IdSolicitudUsuario names a column that has no matching property in this class.
            /// </summary>
            public const string IdSolicitudUsuario = "IdSolicitudUsuario"; 
        }
    }
}
