/*
 * Names the ten address fields of the destinatario with a Destinatario prefix and SAT suffix. Each
 * appears once as a constant in the nested Fields class and again as an override of the inherited
 * FieldNames properties. Code holding a base FieldNames reference gets these strings through
 * virtual dispatch, while code needing compile-time values uses the constants; both give the same
 * literal for each field.
 */
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior
{
    public class CLS_DomicilioDestinatarioSATFieldNames : CLS_DomicilioDestinatario.FieldNames
    {
        /// <summary>
        /// The ten member names match those in the Emisor and Receptor address classes, and only
        /// the Destinatario prefix keeps the three sets of strings apart.
        /// </summary>
        public class Fields
        {
            public const string Calle = "DestinatarioCalleSAT";
            public const string NumeroExterior = "DestinatarioNumeroExteriorSAT";
            public const string NumeroInterior = "DestinatarioNumeroInteriorSAT";
            public const string Colonia = "DestinatarioColoniaSAT";
            public const string Localidad = "DestinatarioLocalidadSAT";
            public const string Referencia = "DestinatarioReferenciaSAT";
            public const string Municipio = "DestinatarioMunicipioSAT";
            public const string Estado = "DestinatarioEstadoSAT";
            public const string Pais = "DestinatarioPaisSAT";
            public const string CodigoPostal = "DestinatarioCodigoPostalSAT";
        }

        /// <summary>
        /// The overrides repeat the Fields literals one for one, in the same order, so renaming a
        /// field takes an edit in both places.
        /// </summary>
        public override string Calle
        {
            get
            {
                return "DestinatarioCalleSAT";
            }
        }

        public override string NumeroExterior
        {
            get
            {
                return "DestinatarioNumeroExteriorSAT";
            }
        }

        public override string NumeroInterior
        {
            get
            {
                return "DestinatarioNumeroInteriorSAT";
            }
        }

        public override string Colonia
        {
            get
            {
                return "DestinatarioColoniaSAT";
            }
        }

        public override string Localidad
        {
            get
            {
                return "DestinatarioLocalidadSAT";
            }
        }

        public override string Referencia
        {
            get
            {
                return "DestinatarioReferenciaSAT";
            }
        }

        public override string Municipio
        {
            get
            {
                return "DestinatarioMunicipioSAT";
            }
        }

        public override string Estado
        {
            get
            {
                return "DestinatarioEstadoSAT";
            }
        }

        public override string Pais
        {
            get
            {
                return "DestinatarioPaisSAT";
            }
        }

        /// <summary>
        /// A new address field needs a constant in Fields and an override here, and the base
        /// FieldNames must declare it virtual or abstract for the override to compile.
        /// </summary>
        public override string CodigoPostal
        {
            get
            {
                return "DestinatarioCodigoPostalSAT";
            }
        }
    }
}
