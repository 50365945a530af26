/*
 * Gives the emisor CURP field the name EmisorCurpSAT, both as the Fields.Curp constant and through
 * the overriding Curp property reached from base FieldNames references.
 */
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior
{
    public class CLS_EmisorSATFieldNames : CLS_Emisor.FieldNames
    {
        public class Fields
        {
            public const string Curp = "EmisorCurpSAT";
        }

        public override string Curp
        {
            get
            {
                return "EmisorCurpSAT";
            }
        }
    }
}
