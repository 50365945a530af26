/*
 * Holds one local transfer line, with its tax name, rate and amount, its own Id and two integer
 * keys, and a FieldNames class of name strings.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ImpLocal
{
    public class CLS_TrasladosLocalesInfo
    {
        public int Id { get; set; }
        public int IdgMaestra { get; set; }
        public int IdImpuestoLocal { get; set; }

        /// <summary>
        /// ImpLocTrasladado
        /// </summary>
        public string ImpLocTrasladado { get; set; }
        public float TasadeTraslado { get; set; }
        public float Importe { get; set; }
        public class FieldNames
        {
            public const string Id = "NUM_DOC";
            /// <summary>
            /// These values come from nameof on the constant's own identifier, so they track
            /// renames; only Id is pinned to NUM_DOC.
            /// </summary>
            public const string IdgMaestra = nameof(IdgMaestra);
            public const string IdImpuestoLocal = nameof(IdImpuestoLocal);
            public const string ImpLocTrasladado = nameof(ImpLocTrasladado);
            public const string TasadeTraslado = nameof(TasadeTraslado);
            public const string Importe = nameof(Importe);
        }
    }
}
