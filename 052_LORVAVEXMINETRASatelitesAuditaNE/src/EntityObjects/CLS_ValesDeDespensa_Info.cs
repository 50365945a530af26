/*
 * Holds a header record whose Detalles list carries its CLS_ValesDeDespensaDET_Info rows;
 * FieldNames maps each scalar property to a column, Id to "NUM_DOC" and the rest to the property
 * name with a "SAT" suffix.
 */
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_ValesDeDespensa_Info
    {
        public int Id { get; set; }

        public double version { get; set; }

        public string tipoOperacion { get; set; }

        public string registroPatronal { get; set; }

        public string numeroDeCuenta { get; set; }

        public double total { get; set; }

        public string UUID { get; set; }

        /// <summary>
        /// Detalles has no FieldNames entry and is null until assigned, so callers must create the
        /// list before adding rows.
        /// </summary>
        public List<CLS_ValesDeDespensaDET_Info> Detalles { get; set; }

        public class FieldNames
        {
            public const string Id = "NUM_DOC";
            public const string version = "versionSAT";
            public const string tipoOperacion = "tipoOperacionSAT";
            public const string registroPatronal = "registroPatronalSAT";
            public const string numeroDeCuenta = "numeroDeCuentaSAT";
            public const string total = "totalSAT";
            public const string UUID = "UUIDSAT";
        }

    }
}
