/*
 * Records one day's SAT CFDI count for either issued or received vouchers. It also holds a status,
 * the request it belongs to, and an updated flag.
 */
using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess
{
    public class CLS_SatCfdiDiarioInfo
    {
        public int Id { get; set; }
        public DateTime Fecha { get; set; }
        /// <summary>
        /// An unassigned Tipo defaults to Emitidos and an unassigned TEstatus to NoExistente,
        /// because each is the enum member with value 0.
        /// </summary>
        public enum Tipo { Emitidos, Recibidos }
        public Tipo TipoComprobante { get; set; }
        public int Cantidad { get; set; }
        public bool MasQuinientos { get; set; }
        public enum TEstatus { NoExistente, Existente }
        public TEstatus Estatus { get; set; }
        public int IdSolicitud { get; set; }
        /// <summary>
        /// Actualizado has no column constant in FieldNames, unlike the other stored properties
        /// apart from the enums' own types.
        /// </summary>
        public bool Actualizado { get; set; }
        public class FieldNames
        {
            public const string Id = "NUM_DOC";
            public const string Fecha = "Fecha";
            public const string TipoComprobante = "TipoComprobante";
            public const string Cantidad = "Cantidad";
            public const string MasQuinientos = "MasQuinientos";
            public const string Estatus = "Estatus";
            public const string IdSolicitud = "IdSolicitud";
        }
    }
}
