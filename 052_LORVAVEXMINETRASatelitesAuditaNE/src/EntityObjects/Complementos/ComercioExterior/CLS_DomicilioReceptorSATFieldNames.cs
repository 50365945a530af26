/*
 * Names the receptor's ten address fields with a Receptor prefix and SAT suffix. They appear
 * twice: as constants in the nested Fields class for compile-time use, and as overrides of the
 * inherited FieldNames properties for code reaching them through a base reference. For every
 * field, both forms yield the identical string.
 */
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior
{
    public class CLS_DomicilioReceptorSATFieldNames : CLS_DomicilioReceptor.FieldNames
    {
        /// <summary>
        /// The member names mirror the Emisor and Destinatario address classes, and the Receptor
        /// prefix is the only thing distinguishing these strings from theirs.
        /// </summary>
        public class Fields
        {
            public const string Calle = "ReceptorCalleSAT";
            public const string NumeroExterior = "ReceptorNumeroExteriorSAT";
            public const string NumeroInterior = "ReceptorNumeroInteriorSAT";
            public const string Colonia = "ReceptorColoniaSAT";
            public const string Localidad = "ReceptorLocalidadSAT";
            public const string Referencia = "ReceptorReferenciaSAT";
            public const string Municipio = "ReceptorMunicipioSAT";
            public const string Estado = "ReceptorEstadoSAT";
            public const string Pais = "ReceptorPaisSAT";
            public const string CodigoPostal = "ReceptorCodigoPostalSAT";
        }

        /// <summary>
        /// The overrides restate the Fields literals instead of referencing them, so any rename has
        /// to be applied in both places.
        /// </summary>
        public override string Calle
        {
            get
            {
                return "ReceptorCalleSAT";
            }
        }

        public override string NumeroExterior
        {
            get
            {
                return "ReceptorNumeroExteriorSAT";
            }
        }

        public override string NumeroInterior
        {
            get
            {
                return "ReceptorNumeroInteriorSAT";
            }
        }

        public override string Colonia
        {
            get
            {
                return "ReceptorColoniaSAT";
            }
        }

        public override string Localidad
        {
            get
            {
                return "ReceptorLocalidadSAT";
            }
        }

        public override string Referencia
        {
            get
            {
                return "ReceptorReferenciaSAT";
            }
        }

        public override string Municipio
        {
            get
            {
                return "ReceptorMunicipioSAT";
            }
        }

        public override string Estado
        {
            get
            {
                return "ReceptorEstadoSAT";
            }
        }

        public override string Pais
        {
            get
            {
                return "ReceptorPaisSAT";
            }
        }

        /// <summary>
        /// Extending the address means adding a constant to Fields and an override here, and the
        /// base FieldNames must expose the property as virtual or abstract.
        /// </summary>
        public override string CodigoPostal
        {
            get
            {
                return "ReceptorCodigoPostalSAT";
            }
        }
    }
}
