/*
 * Daily count of issued or received CFDI for one date, linked to a request through IdSolicitud,
 * with MasQuinientos and existence flags; Actualizado has no column in FieldNames.
 */
using System;

namespace SATProcessCore.EntityObjects.SATWSProcess
{
    public class CLS_SatCfdiDiarioInfo
    {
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

        public enum Tipo
        {
            /// <summary>
            /// Only two values exist: every alias below equals Emitidos (0) or Recibidos (1), so
            /// parsing any of those names yields one of the two, while turning a value back into
            /// text may give any of its aliases.
            /// </summary>
            Emitidos,
            Recibidos,
            // the names AuditaNET's windows give the two kinds
            Emitido = Emitidos,
            Recibido = Recibidos,
            EMITIDOS = Emitidos,
            RECIBIDOS = Recibidos,
            Emisor = Emitidos,
            Receptor = Recibidos,
            Invoices = Emitidos,
            Receive = Recibidos
        }

        public enum TEstatus
        {
            NoExistente,
            Existente
        }

        public Int32 Id { get; set; }

        public DateTime Fecha { get; set; }

        public Tipo TipoComprobante { get; set; }

        public Int32 Cantidad { get; set; }

        public Boolean MasQuinientos { get; set; }

        public TEstatus Estatus { get; set; }

        public Int32 IdSolicitud { get; set; }

        public Boolean Actualizado { get; set; }
    }
}
