/*
 * Names the emisor's ten address fields with an Emisor prefix and SAT suffix. Each field appears
 * as a constant in the nested Fields class and as an override of the matching inherited FieldNames
 * property, and both return the same literal. Virtual dispatch gives code working through a base
 * FieldNames reference these strings.
 */
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior
{
    public class CLS_DomicilioEmisorSATFieldNames : CLS_DomicilioEmisor.FieldNames
    {
        /// <summary>
        /// Only the Emisor prefix separates these strings from the Destinatario and Receptor
        /// address names, which use the same ten member names.
        /// </summary>
        public class Fields
        {
            public const string Calle = "EmisorCalleSAT";
            public const string NumeroExterior = "EmisorNumeroExteriorSAT";
            public const string NumeroInterior = "EmisorNumeroInteriorSAT";
            public const string Colonia = "EmisorColoniaSAT";
            public const string Localidad = "EmisorLocalidadSAT";
            public const string Referencia = "EmisorReferenciaSAT";
            public const string Municipio = "EmisorMunicipioSAT";
            public const string Estado = "EmisorEstadoSAT";
            public const string Pais = "EmisorPaisSAT";
            public const string CodigoPostal = "EmisorCodigoPostalSAT";
        }

        /// <summary>
        /// Each override below hardcodes the same literal as its Fields constant rather than
        /// reading it, so the pairs must be kept equal by hand.
        /// </summary>
        public override string Calle
        {
            get
            {
                return "EmisorCalleSAT";
            }
        }

        public override string NumeroExterior
        {
            get
            {
                return "EmisorNumeroExteriorSAT";
            }
        }

        public override string NumeroInterior
        {
            get
            {
                return "EmisorNumeroInteriorSAT";
            }
        }

        public override string Colonia
        {
            get
            {
                return "EmisorColoniaSAT";
            }
        }

        public override string Localidad
        {
            get
            {
                return "EmisorLocalidadSAT";
            }
        }

        public override string Referencia
        {
            get
            {
                return "EmisorReferenciaSAT";
            }
        }

        public override string Municipio
        {
            get
            {
                return "EmisorMunicipioSAT";
            }
        }

        public override string Estado
        {
            get
            {
                return "EmisorEstadoSAT";
            }
        }

        public override string Pais
        {
            get
            {
                return "EmisorPaisSAT";
            }
        }

        /// <summary>
        /// Adding an address field needs both a constant above and an override here, and the
        /// override compiles only against a virtual or abstract base property.
        /// </summary>
        public override string CodigoPostal
        {
            get
            {
                return "EmisorCodigoPostalSAT";
            }
        }
    }
}
