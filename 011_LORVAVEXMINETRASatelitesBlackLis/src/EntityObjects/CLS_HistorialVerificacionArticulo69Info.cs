/*
 * Records the totals of one verification run as plain properties. These are counts and amounts
 * split between suppliers and clients and between GDA and AUD, with overall totals, plus article,
 * message and action text. The nested FieldNames class gives each property's column name, which
 * matches the property name except for Id, which maps to NUM_DOC. No totals are computed or
 * checked here.
 */
using System;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects
{
    public class CLS_HistorialVerificacionArticulo69Info {
        #region Properties

        public int Id { get; set; }
        public DateTime FechaVerificacion { get; set; }
        /// <summary>
        /// Counts such as this one are doubles, not integers, so they can hold fractional values,
        /// and callers must round or cast when they need whole numbers.
        /// </summary>
        public double TotalVericacion { get; set; }
        public double CantidadEncontrados { get; set; }
        public double CantidadRFCProveedores { get; set; }
        /// <summary>
        /// Each group pairs a count with an amount for GDA and for AUD, and nothing here enforces
        /// that the combined totals below equal the supplier and client figures added together.
        /// </summary>
        public double TotalComprobantesProveedores_GDA { get; set; }
        public double MontoTotalProveedores_GDA { get; set; }
        public double TotalComprobantesProveedores_AUD { get; set; }
        public double MontoTotalProveedores_AUD { get; set; }
        public double CantidadRFCClientes { get; set; }
        public double TotalComprobantesClientes_GDA { get; set; }
        public double MontoTotalClientes_GDA { get; set; }
        public double TotalComprobantesClientes_AUD { get; set; }
        public double MontoTotalClientes_AUD { get; set; }
        public double TotalComprobantes_GDA { get; set; }
        public double MontoTotalComprobantes_GDA { get; set; }
        public double TotalComprobantes_AUD { get; set; }
        public double MontoTotalComprobantes_AUD { get; set; }
        /// <summary>
        /// Articulo is a string here, while the control-log entry stores its own Articulo as an
        /// int.
        /// </summary>
        public string Articulo { get; set; }
        public string Message { get; set; }
        public string Accion { get; set; }

        #endregion

        #region FieldNames

        public class FieldNames {
            public const string Id = "NUM_DOC";
            public const string FechaVerificacion = "FechaVerificacion";
            /// <summary>
            /// The column name repeats the property's spelling exactly, so keep both in step if
            /// either is renamed.
            /// </summary>
            public const string TotalVericacion = "TotalVericacion";
            public const string CantidadEncontrados = "CantidadEncontrados";
            public const string CantidadRFCProveedores = "CantidadRFCProveedores";
            public const string TotalComprobantesProveedores_GDA = "TotalComprobantesProveedores_GDA";
            public const string MontoTotalProveedores_GDA = "MontoTotalProveedores_GDA";
            public const string TotalComprobantesProveedores_AUD = "TotalComprobantesProveedores_AUD";
            public const string MontoTotalProveedores_AUD = "MontoTotalProveedores_AUD";
            public const string CantidadRFCClientes = "CantidadRFCClientes";
            public const string TotalComprobantesClientes_GDA = "TotalComprobantesClientes_GDA";
            public const string MontoTotalClientes_GDA = "MontoTotalClientes_GDA";
            public const string TotalComprobantesClientes_AUD = "TotalComprobantesClientes_AUD";
            public const string MontoTotalClientes_AUD = "MontoTotalClientes_AUD";
            public const string TotalComprobantes_GDA = "TotalComprobantes_GDA";
            public const string MontoTotalComprobantes_GDA = "MontoTotalComprobantes_GDA";
            public const string TotalComprobantes_AUD = "TotalComprobantes_AUD";
            public const string MontoTotalComprobantes_AUD = "MontoTotalComprobantes_AUD";
            public const string Articulo = "Articulo";
            public const string Message = "Message";
            public const string Accion = "Accion";
        }

        #endregion
    }
}
