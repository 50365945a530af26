/*
 * Names the receptor's CURP and tax registration fields with a Receptor prefix and SAT suffix,
 * both as Fields constants and as overriding properties.
 */
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior
{
    public class CLS_ReceptorSATFieldNames : CLS_Receptor.FieldNames
    {
        /// <summary>
        /// Each constant must equal the literal returned by the same-named override below.
        /// </summary>
        public class Fields
        {
            public const string Curp = "ReceptorCurpSAT";
            public const string NumRegIdTrib = "ReceptorNumRegIdTribSAT";
        }

        public override string Curp
        {
            get
            {
                return "ReceptorCurpSAT";
            }
        }

        public override string NumRegIdTrib
        {
            get
            {
                return "ReceptorNumRegIdTribSAT";
            }
        }
    }
}
