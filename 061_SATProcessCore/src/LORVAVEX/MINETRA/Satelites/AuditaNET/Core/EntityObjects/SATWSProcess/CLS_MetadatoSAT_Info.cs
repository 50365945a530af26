/*
 * Row shape for one invoice metadata entry keyed by UUID: issuer and receiver RFC and name,
 * certifying provider RFC, certification, issue and cancellation dates, amount, effect and status.
 * FieldNames gives the column names.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess
{
    using System;

    public class CLS_MetadatoSAT_Info
    {
        #region - Properties -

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
        /// Monto is a string, so any numeric handling is left to the code that reads it.
        /// </summary>
        public string Monto { get; set; }
        public string EfectoComprobante { get; set; }
        public string Estatus { get; set; }
        /// <summary>
        /// Non-nullable, so an uncancelled entry must still carry some DateTime value here.
        /// </summary>
        public DateTime FechaCancelacion { get; set; }

        #endregion - Properties -

        #region - Nombre de campos en la base de datos -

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
            /// FechaCertificacion is stored in the FechaCertificacionSat column. IdSolicitudUsuario
            /// names a column that has no matching property in this class.
            /// </summary>
            public const string FechaCertificacionSat = "FechaCertificacionSat";
            public const string FechaEmision = "FechaEmision";
            public const string Monto = "Monto";
            public const string EfectoComprobante = "EfectoComprobante";
            public const string Estatus = "Estatus";
            public const string FechaCancelacion = "FechaCancelacion";
            public const string IdSolicitudUsuario = "IdSolicitudUsuario";
        }

        #endregion - Nombre de campos en la base de datos -
    }
}
