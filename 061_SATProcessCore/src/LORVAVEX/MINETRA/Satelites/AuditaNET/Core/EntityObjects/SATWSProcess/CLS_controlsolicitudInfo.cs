/*
 * Record of one action taken on a request. It holds the SAT and user request ids, the action, two
 * status values (EstatusA and EstatusN), a date and a creation timestamp, the result, the Intentos
 * and EnCola counters, and the SAT code and message. FieldNames gives mostly lower-case column
 * names.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess
{
    using SATProcessCore.EntityObjects.Enums;
    using System;

    public class CLS_controlsolicitudInfo
    {
        #region - Properties -

        public int Id { get; set; }
        public string Idsolicitud { get; set; }
        public string IdSolicitudUsuario { get; set; }
        public Acciones Accion { get; set; }
        public SolicitudSAT.Status EstatusA { get; set; }
        public SolicitudSAT.Status EstatusN { get; set; }
        public DateTime Fecha { get; set; }

        /// <summary>
        /// Se guarda por defecto la fecha actual en el servidor local. Se modifica en la operación modificar solicitud, con el propósito de, conocer el atraso respecto a la base de datos.
        /// </summary>
        public DateTime FechaAlta { get; set; }
        public string Resultado { get; set; }
        public double Intentos { get; set; }
        public double EnCola { get; set; }
        public string Codigo { get; set; }
        public string Mensaje { get; set; }

        #endregion - Properties -

        #region - Nombre de campos en la base de datos -

        /// <summary>
        /// Column names differ in case from the properties, and FechaAlta maps to FHA_ALTA, so
        /// lookups should use these constants instead of the property names.
        /// </summary>
        public class FieldNames
        {
            public const string Id = "NUM_DOC";
            public const string IdSolicitud = "idsolicitud";
            public const string IdSolicitudUsuario = "idSolicitudUsuario";
            public const string Accion = "accion";
            public const string EstatusA = "estatusA";
            public const string EstatusN = "estatusN";
            public const string Fecha = "Fecha";
            public const string FechaAlta = "FHA_ALTA";
            public const string Resultado = "resultado";
            public const string Intentos = "intentos";
            public const string EnCola = "encola";
            public const string Codigo = "codigo";
            public const string Mensaje = "mensaje";
        }

        #endregion - Nombre de campos en la base de datos -
    }
}
