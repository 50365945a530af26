/*
 * Records the result of one verification. It holds the date, how many were checked and found,
 * provider and client RFC counts, document counts and amounts, overall totals, and the article,
 * message and action text. FielNames holds one key per property, named as the property except Id,
 * which maps to "NUM_DOC".
 */
using System;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69;
using LORVAVEX.MINETRA.Tools;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69
{
    public class CLS_HistorialVerificacionArticulo69Info
    {
        public class FielNames
        {
            public const string Id = "NUM_DOC";
            public const string FechaVerificacion = "FechaVerificacion";
            public const string TotalVericacion = "TotalVericacion";
            public const string CantidadEncontrados = "CantidadEncontrados";
            public const string CantidadRFCProveedores = "CantidadRFCProveedores";
            public const string TotalComprobantesProveedores = "TotalComprobantesProveedores";
            public const string MontoTotalProveedores = "MontoTotalProveedores";
            public const string CantidadRFCClientes = "CantidadRFCClientes";
            public const string TotalComprobantesClientes = "TotalComprobantesClientes";
            public const string MontoTotalClientes = "MontoTotalClientes";
            public const string TotalComprobantes = "TotalComprobantes";
            public const string MontoTotalFacturas = "MontoTotalFacturas";
            public const string Articulo = "Articulo";
            public const string Message = "Message";
            public const string Accion = "Accion";

        }

        public int Id { get; set; }
        public DateTime FechaVerificacion { get; set; }
        public int TotalVericacion { get; set; }
        public int CantidadEncontrados { get; set; }
        public int CantidadRFCProveedores { get; set; }
        public int TotalComprobantesProveedores { get; set; }
        /// <summary>
        /// Amounts are double, which is binary floating point, so summing money values can leave
        /// small rounding differences.
        /// </summary>
        public double MontoTotalProveedores { get; set; }
        public int CantidadRFCClientes { get; set; }
        public int TotalComprobantesClientes { get; set; }
        public double MontoTotalClientes { get; set; }
        /// <summary>
        /// The overall totals are separate settable values and nothing here derives them. For
        /// example, 3 provider and 2 client documents give a TotalComprobantes of 5 only if the
        /// caller sets it.
        /// </summary>
        public int TotalComprobantes { get; set; }
        public double MontoTotalFacturas { get; set; }
        public String Articulo { get; set; }
        public String Message { get; set; }
        public String Accion { get; set; }
    }
}
