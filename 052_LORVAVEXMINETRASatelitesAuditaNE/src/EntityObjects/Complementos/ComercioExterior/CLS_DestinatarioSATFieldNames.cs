/*
 * Names the destinatario's tax registration, RFC, CURP and name fields with a Destinatario prefix
 * and SAT suffix. Each name appears both as a Fields constant and as an override of the inherited
 * FieldNames property, and the two return the same literal.
 */
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior
{
    public class CLS_DestinatarioSATFieldNames : CLS_Destinatario.FieldNames
    {
        /// <summary>
        /// The Destinatario prefix keeps these four names distinct from the similar Emisor and
        /// Receptor names in the sibling classes.
        /// </summary>
        public class Fields
        {
            public const string NumRegIdTrib = "DestinatarioNumRegIdTribSAT";

            public const string Rfc = "DestinatarioRfcSAT";

            public const string Curp = "DestinatarioCurpSAT";

            public const string Nombre = "DestinatarioNombreSAT";
        }

        public override string NumRegIdTrib
        {
            get
            {
                return "DestinatarioNumRegIdTribSAT";
            }
        }

        public override string Rfc
        {
            get
            {
                return "DestinatarioRfcSAT";
            }
        }

        public override string Curp
        {
            get
            {
                return "DestinatarioCurpSAT";
            }
        }

        public override string Nombre
        {
            get
            {
                return "DestinatarioNombreSAT";
            }
        }
    }
}
