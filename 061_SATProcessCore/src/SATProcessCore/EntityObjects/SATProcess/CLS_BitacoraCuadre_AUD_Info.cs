/*
 * Records one reconciliation check for a project and month. It holds the metadata count against
 * the CFDI count, whether they matched, the check and new-CFDI dates, the project and company
 * names, the start and end dates, and a result and message. FieldNames gives each column name.
 */
using System;

namespace SATProcessCore.EntityObjects.SATProcess
{
    public class CLS_BitacoraCuadre_AUD_Info
    {
        public int Id { get; set; }
        public int ProjectId { get; set; }
        public int Anio { get; set; }
        /// <summary>
        /// Mes is text while Anio is an integer, so the month is kept in whatever text form the
        /// caller stores.
        /// </summary>
        public string Mes { get; set; }
        public int Metadatos { get; set; }
        public int CFDI { get; set; }
        public bool Cuadrado { get; set; }
        public DateTime FechaVerificacion { get; set; }
        public DateTime Fha_Nuevos_CFDI { get; set; }
        public string Proyecto { get; set; }
        public string Empresa { get; set; }
        public DateTime FechaInicio { get; set; }
        public DateTime FechaFin { get; set; }
        public string Resultado { get; set; }

        public string Mensaje { get; set; }

        public class FieldNames
        {
            /// <summary>
            /// Id maps to NUM_DOC; the remaining constants are identical to their property names.
            /// </summary>
            public const string Id = "NUM_DOC";
            public const string ProjectId = "ProjectId";
            public const string Anio = "Anio";
            public const string Mes = "Mes";
            public const string Metadatos = "Metadatos";
            public const string CFDI = "CFDI";
            public const string Cuadrado = "Cuadrado";
            public const string FechaVerificacion = "FechaVerificacion";
            public const string Fha_Nuevos_CFDI = "Fha_Nuevos_CFDI";
            public const string Proyecto = "Proyecto";
            public const string Empresa = "Empresa";
            public const string FechaInicio = "FechaInicio";
            public const string FechaFin = "FechaFin";
            public const string Resultado = "Resultado";
            public const string Mensaje = "Mensaje";
        }
    }
}
