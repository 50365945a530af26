/*
 * Holds one local retention line, with its tax name, rate and amount, its own Id and two integer
 * keys, and a FieldNames class of name strings.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ImpLocal
{
    public class CLS_RetencionesLocalesInfo
    {
        public int Id { get; set; }

        public int IdgMaestra { get; set; }
        public int IdImpuestoLocal { get; set; }

        /// <summary>
        /// ImpLocRetenido
        /// </summary>

        public string ImpLocRetenido { get; set; }
        public float TasadeRetencion { get; set; }
        public float Importe { get; set; }
        public class FieldNames
        {
            public const string Id = "NUM_DOC";
            /// <summary>
            /// nameof gives the constant's identifier text, so the value follows a refactoring
            /// rename; Id instead is fixed to NUM_DOC.
            /// </summary>
            public const string IdgMaestra = nameof(IdgMaestra);
            public const string IdImpuestoLocal = nameof(IdImpuestoLocal);
            public const string ImpLocRetenido = nameof(ImpLocRetenido);
            public const string TasadeRetencion = nameof(TasadeRetencion);
            public const string Importe = nameof(Importe);
        }

    }
}
