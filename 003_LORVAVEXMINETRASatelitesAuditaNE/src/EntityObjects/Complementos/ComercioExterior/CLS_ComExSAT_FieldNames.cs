/*
 * Supplies SAT-specific field names for six Facturak FieldNames base classes: the recipient, the
 * issuer, receptor and recipient addresses, the merchandise and the specific description. Each
 * override reads a const from its nested Fields class, so code that asks a base FieldNames
 * reference for a name gets the SAT text through virtual dispatch. The overrides hold no instance
 * state, so every instance of a class returns the same strings. The file also declares ten empty
 * subclasses of Facturak entity types.
 */
using LORVAVEX.MINETRA.Satelites.Facturak.Entity;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior
{
    #region FieldNames
    /// <summary>
    /// Overrides four getters, each returning "Destinatario" plus the field plus "SAT". For
    /// example, Rfc yields "DestinatarioRfcSAT" even when read through a
    /// CLS_Destinatario.FieldNames reference. Base members not overridden here keep their base
    /// values.
    /// </summary>
    public class CLS_DestinatarioSATFieldNames : LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Destinatario.FieldNames
    {
        public override string NumRegIdTrib
        {
            get
            {
                // The getter returns the Fields constant rather than its own literal, so editing
                // Fields.NumRegIdTrib changes both the constant and what this getter returns.
                return Fields.NumRegIdTrib;
            }
        }

        public override string Rfc
        {
            get
            {
                return Fields.Rfc;
            }
        }
        public override string Curp
        {
            get
            {
                return Fields.Curp;
            }
        }
        public override string Nombre
        {
            get
            {
                return Fields.Nombre;
            }
        }

        /// <summary>
        /// These are const, so assemblies that read Fields directly get the text copied in when
        /// they compile. Callers of the getters see a changed value as soon as this assembly is
        /// rebuilt.
        /// </summary>
        public class Fields
        {
            public const string NumRegIdTrib = "DestinatarioNumRegIdTribSAT";
            public const string Rfc = "DestinatarioRfcSAT";
            public const string Curp = "DestinatarioCurpSAT";
            public const string Nombre = "DestinatarioNombreSAT";
        }
    }

    /// <summary>
    /// Overrides ten address getters, each returning "Emisor" plus the field plus "SAT"; for
    /// example, CodigoPostal yields "EmisorCodigoPostalSAT".
    /// </summary>
    public class CLS_DomicilioEmisorSATFieldNames : LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_DomicilioEmisor.FieldNames
    {
        public override string Calle
        {
            get
            {
                return Fields.Calle;
            }
        }

        public override string NumeroExterior
        {
            get
            {
                return Fields.NumeroExterior;
            }
        }

        public override string NumeroInterior
        {
            get
            {
                return Fields.NumeroInterior;
            }
        }

        public override string Colonia
        {
            get
            {
                return Fields.Colonia;
            }
        }

        public override string Localidad
        {
            get
            {
                return Fields.Localidad;
            }
        }

        public override string Referencia
        {
            get
            {
                return Fields.Referencia;
            }
        }

        public override string Municipio
        {
            get
            {
                return Fields.Municipio;
            }
        }

        public override string Estado
        {
            get
            {
                return Fields.Estado;
            }
        }

        public override string Pais
        {
            get
            {
                return Fields.Pais;
            }
        }
        public override string CodigoPostal
        {
            get
            {
                return Fields.CodigoPostal;
            }
        }

        /// <summary>
        /// The three address classes share the same field parts, so the prefix "Emisor" is what
        /// keeps these names apart from the receptor and recipient address names below.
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
    }

    /// <summary>
    /// Has the same ten getters as the issuer address class but with the prefix "Receptor". For
    /// example, Calle yields "ReceptorCalleSAT" where the issuer class gives "EmisorCalleSAT".
    /// </summary>
    public class CLS_DomicilioReceptorSATFieldNames : LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_DomicilioReceptor.FieldNames
    {
        public override string Calle
        {
            get
            {
                return Fields.Calle;
            }
        }

        public override string NumeroExterior
        {
            get
            {
                return Fields.NumeroExterior;
            }
        }

        public override string NumeroInterior
        {
            get
            {
                return Fields.NumeroInterior;
            }
        }

        public override string Colonia
        {
            get
            {
                return Fields.Colonia;
            }
        }

        public override string Localidad
        {
            get
            {
                return Fields.Localidad;
            }
        }

        public override string Referencia
        {
            get
            {
                return Fields.Referencia;
            }
        }

        public override string Municipio
        {
            get
            {
                return Fields.Municipio;
            }
        }

        public override string Estado
        {
            get
            {
                return Fields.Estado;
            }
        }

        public override string Pais
        {
            get
            {
                return Fields.Pais;
            }
        }
        public override string CodigoPostal
        {
            get
            {
                return Fields.CodigoPostal;
            }
        }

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
    }

    /// <summary>
    /// Has the same ten getters with the prefix "Destinatario". CLS_DestinatarioSATFieldNames uses
    /// that prefix too, but the field parts differ, so none of the shown constants collide: Rfc
    /// there gives "DestinatarioRfcSAT" and Calle here gives "DestinatarioCalleSAT".
    /// </summary>
    public class CLS_DomicilioDestinatarioSATFieldNames : LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_DomicilioDestinatario.FieldNames
    {
        public override string Calle
        {
            get
            {
                return Fields.Calle;
            }
        }

        public override string NumeroExterior
        {
            get
            {
                return Fields.NumeroExterior;
            }
        }

        public override string NumeroInterior
        {
            get
            {
                return Fields.NumeroInterior;
            }
        }

        public override string Colonia
        {
            get
            {
                return Fields.Colonia;
            }
        }

        public override string Localidad
        {
            get
            {
                return Fields.Localidad;
            }
        }

        public override string Referencia
        {
            get
            {
                return Fields.Referencia;
            }
        }

        public override string Municipio
        {
            get
            {
                return Fields.Municipio;
            }
        }

        public override string Estado
        {
            get
            {
                return Fields.Estado;
            }
        }

        public override string Pais
        {
            get
            {
                return Fields.Pais;
            }
        }
        public override string CodigoPostal
        {
            get
            {
                return Fields.CodigoPostal;
            }
        }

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
    }

    /// <summary>
    /// Overrides seven merchandise getters, each returning the field name with a "SAT" suffix and
    /// no prefix; for example, FraccionArancelaria yields "FraccionArancelariaSAT".
    /// </summary>
    public class CLS_MercanciaSATFieldNames : LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Mercancia.FieldNames
    {
        public override string NoIdentificacion
        {
            get
            {
                return Fields.NoIdentificacion;
            }
        }

        public override string FraccionArancelaria
        {
            get
            {
                return Fields.FraccionArancelaria;
            }
        }

        public override string CantidadAduana
        {
            get
            {
                return Fields.CantidadAduana;
            }
        }

        public override string UnidadAduana
        {
            get
            {
                return Fields.UnidadAduana;
            }
        }

        public override string ValorUnitarioAduana
        {
            get
            {
                return Fields.ValorUnitarioAduana;
            }
        }

        public override string ValorDolares
        {
            get
            {
                return Fields.ValorDolares;
            }
        }

        public override string OperacionId
        {
            get
            {
                return Fields.OperacionId;
            }
        }

        public class Fields
        {
            /// <summary>
            /// Id is the one constant here that no getter in this class returns, so code that needs
            /// it must read Fields.Id directly.
            /// </summary>
            public const string Id = "Num_Doc";
            public const string NoIdentificacion = "NoIdentificacionSAT";
            public const string FraccionArancelaria = "FraccionArancelariaSAT";
            public const string CantidadAduana = "CantidadAduanaSAT";
            public const string UnidadAduana = "UnidadAduanaSAT";
            public const string ValorUnitarioAduana = "ValorUnitarioAduanaSAT";
            public const string ValorDolares = "ValorDolaresSAT";
            /// <summary>
            /// CLS_DescripcionEspecificaSATFieldNames.OperacionId returns this same
            /// "OperacionIdSAT" text, so both classes name that field identically.
            /// </summary>
            public const string OperacionId = "OperacionIdSAT";
        }
    }

    /// <summary>
    /// Overrides five getters, each returning the field name with a "SAT" suffix; for example,
    /// NumeroSerie yields "NumeroSerieSAT".
    /// </summary>
    public class CLS_DescripcionEspecificaSATFieldNames : LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_DescripcionEspecifica.FieldNames
    {
        public override string Marca
        {
            get
            {
                return Fields.Marca;
            }
        }

        public override string Modelo
        {
            get
            {
                return Fields.Modelo;
            }
        }

        public override string SubModelo
        {
            get
            {
                return Fields.SubModelo;
            }
        }

        public override string NumeroSerie
        {
            get
            {
                return Fields.NumeroSerie;
            }
        }

        public override string OperacionId
        {
            get
            {
                return Fields.OperacionId;
            }
        }

        public class Fields
        {
            public const string Marca = "MarcaSAT";
            public const string Modelo = "ModeloSAT";
            public const string SubModelo = "SubModeloSAT";
            public const string NumeroSerie = "NumeroSerieSAT";
            public const string OperacionId = "OperacionIdSAT";
        }
    }
    #endregion

    /// <summary>
    /// This class and the nine after it are empty. Each inherits all members of its Facturak base
    /// and adds none, so instances behave as the base does. Nothing shown ties them to the SAT
    /// field-name classes above.
    /// </summary>
    public class CLS_ComercioExteriorSATInfo : CLS_ComercioExteriorInfo
    {

    }
    public class CLS_EmisorSATInfo : CLS_Emisor
    {

    }
    public class CLS_PropietarioSATInfo : CLS_Propietario
    {

    }
    public class CLS_ReceptorSATInfo : CLS_Receptor
    {

    }
    /// <summary>
    /// Matches CLS_DestinatarioSATFieldNames by name only; this class is empty and refers to no
    /// field-name class.
    /// </summary>
    public class CLS_DestinatarioSATInfo : CLS_Destinatario
    {

    }
    /// <summary>
    /// Gets all its members from CLS_DomicilioEmisor. The SAT names for those members are in
    /// CLS_DomicilioEmisorSATFieldNames above, but this class does not reference that class.
    /// </summary>
    public class CLS_DomicilioEmisorSATInfo:CLS_DomicilioEmisor
    {

    }
    public class CLS_DomicilioReceptorSATInfo : CLS_DomicilioReceptor
    {

    }
    public class CLS_DomicilioDestinatarioSATInfo : CLS_DomicilioDestinatario
    {

    }
    /// <summary>
    /// Gets all its members from CLS_Mercancia. CLS_MercanciaSATFieldNames holds the matching SAT
    /// names, but this class does not use them.
    /// </summary>
    public class CLS_MercanciaSATInfo:CLS_Mercancia
    {

    }
    public class CLS_DescipcionEspecificaSATInfo : CLS_DescripcionEspecifica
    {

    }
}
