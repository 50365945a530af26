/*
 * Names the propietario's tax registration and fiscal residence fields with a Propietario prefix
 * and SAT suffix, both as Fields constants and as overrides of the inherited FieldNames
 * properties.
 */
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior
{
    public class CLS_PropietarioSATFieldNames : CLS_Propietario.FieldNames
    {
        public class Fields
        {
            /// <summary>
            /// This constant and its property keep the Propietario prefix in the identifier itself,
            /// unlike NumRegIdTrib in the Destinatario and Receptor classes.
            /// </summary>
            public const string PropietarioNumRegIdTrib = "PropietarioNumRegIdTribSAT";
            public const string ResidenciaFiscal = "PropietarioResidenciaFiscalSAT";
        }

        public override string PropietarioNumRegIdTrib
        {
            get
            {
                return "PropietarioNumRegIdTribSAT";
            }
        }

        public override string ResidenciaFiscal
        {
            get
            {
                return "PropietarioResidenciaFiscalSAT";
            }
        }
    }
}
