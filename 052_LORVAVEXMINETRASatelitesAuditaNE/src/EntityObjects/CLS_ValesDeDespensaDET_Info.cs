/*
 * Holds one detail row of a CLS_ValesDeDespensa_Info record, which keeps these rows in its
 * Detalles list; FieldNames gives the column for each property, with Id mapped to "Num_Doc" and
 * the rest named after the property plus "SAT".
 */
using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_ValesDeDespensaDET_Info
    {
        public int Id { get; set; }

        public string identificador { get; set; }

        /// <summary>
        /// DateTime is a value type, so an unset fecha reads as DateTime.MinValue rather than null.
        /// </summary>
        public DateTime fecha { get; set; }

        public string rfc { get; set; }

        public string curp { get; set; }

        public string nombre { get; set; }

        public string numSeguridadSocial { get; set; }

        public double importe { get; set; }

        public class FieldNames
        {
            public const string Id = "Num_Doc";
            public const string identificador = "identificadorSAT";
            public const string fecha = "fechaSAT";
            public const string rfc = "rfcSAT";
            public const string curp = "curpSAT";
            public const string nombre = "nombreSAT";
            public const string numSeguridadSocial = "numSeguridadSocialSAT";
            public const string importe = "importeSAT";
        }
    }
}
