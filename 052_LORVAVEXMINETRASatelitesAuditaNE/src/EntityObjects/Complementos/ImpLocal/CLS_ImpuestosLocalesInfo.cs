/*
 * Holds a local-tax summary with its version, retention and transfer totals and two child lists,
 * plus a FieldNames class of matching name strings.
 */
using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ImpLocal
{
    public class CLS_ImpuestosLocalesInfo
    {
        public int Id { get; set; }
        public int IdgMaestra { get; set; }
        public string Version { get; set; }
        public float TotaldeRetenciones { get; set; }
        public float TotaldeTraslados { get; set; }

        /// <summary>
        /// Neither list has an initializer, so both stay null until assigned and callers must check
        /// before iterating.
        /// </summary>
        public List<CLS_RetencionesLocalesInfo> CLS_RetencionesLocalesInfo { get; set; }
        public List<CLS_TrasladosLocalesInfo> CLS_TransladoLocalesInfo { get; set; }
        public class FieldNames
        {
            /// <summary>
            /// Id maps to NUM_DOC, while the others take each identifier's own text through nameof,
            /// so renaming a constant also changes its string.
            /// </summary>
            public const string Id = "NUM_DOC";
            public const string IdgMaestra = nameof(IdgMaestra);
            public const string Version = nameof(Version);
            public const string TotaldeRetenciones = nameof(TotaldeRetenciones);
            public const string TotaldeTraslados = nameof(TotaldeTraslados);
        }
    }
}
