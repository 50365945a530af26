/*
 * Supplies SAT-suffixed name strings for the foreign-trade fields in two parallel forms. The
 * nested DataBaseFieldName class holds compile-time constants that can be used in attributes and
 * switch cases. The class itself overrides the inherited FieldNames properties, which code holding
 * a base FieldNames reference reaches through virtual dispatch. Each override returns the same
 * literal as its same-named constant, so both paths yield one string per field. The two sets are
 * written out separately, so a name changed in one place must also be changed in the other.
 */
using System;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior
{
    public class CLS_ComercioExteriorSATFieldNames : CLS_ComercioExteriorInfo.FieldNames
    {
        /// <summary>
        /// These constants are fixed at compile time and copied into the assemblies that use them,
        /// so changing a value means rebuilding those callers; the overriding properties below are
        /// read at run time instead.
        /// </summary>
        public class DataBaseFieldName
        {
            /// <summary>
            /// ID maps to NUM_DOC without the SAT suffix and, unlike every other constant here, has
            /// no overriding property below, so it is reachable only as a constant.
            /// </summary>
            public const string ID = "NUM_DOC";
            public const string CertificadoOrigen = "CertificadoOrigenSAT";
            public const string ClaveDePedimento = "ClaveDePedimentoSAT";
            public const string Incoterm = "IncotermSAT";
            public const string MotivoTraslado = "MotivoTrasladoSAT";
            public const string NumCertificadoOrigen = "NumCertificadoOrigenSAT";
            public const string NumeroExportadorConfiable = "NumeroExportadorConfiableSAT";
            public const string Observaciones = "ObservacionesSAT";
            public const string OperacionBookId = "OperacionBookIdSAT";
            public const string OperacionGenericId = "OperacionGenericIdSAT";
            public const string OperacionId = "OperacionIdSAT";
            public const string Subdivision = "SubdivisionSAT";
            public const string TipoCambioUSD = "TipoCambioUSDSAT";
            public const string TipoOperacion = "TipoOperacionSAT";
            public const string TotalUSD = "TotalUSDSAT";
            public const string Version = "VersionSAT";
        }

        /// <summary>
        /// This and each following override repeats its literal instead of referring to the
        /// DataBaseFieldName constant, so the two must be edited together.
        /// </summary>
        public override string CertificadoOrigen
        {
            get
            {
                return "CertificadoOrigenSAT";
            }
        }

        public override string ClaveDePedimento
        {
            get
            {
                return "ClaveDePedimentoSAT";
            }
        }

        public override string Incoterm
        {
            get
            {
                return "IncotermSAT";
            }
        }

        public override string MotivoTraslado
        {
            get
            {
                return "MotivoTrasladoSAT";
            }
        }

        public override string NumCertificadoOrigen
        {
            get
            {
                return "NumCertificadoOrigenSAT";
            }
        }

        public override string NumeroExportadorConfiable
        {
            get
            {
                return "NumeroExportadorConfiableSAT";
            }
        }

        public override string Observaciones
        {
            get
            {
                return "ObservacionesSAT";
            }
        }

        public override string OperacionBookId
        {
            get
            {
                return "OperacionBookIdSAT";
            }
        }

        public override string OperacionGenericId
        {
            get
            {
                return "OperacionGenericIdSAT";
            }
        }

        public override string OperacionId
        {
            get
            {
                return "OperacionIdSAT";
            }
        }

        public override string Subdivision
        {
            get
            {
                return "SubdivisionSAT";
            }
        }

        public override string TipoCambioUSD
        {
            get
            {
                return "TipoCambioUSDSAT";
            }
        }

        public override string TipoOperacion
        {
            get
            {
                return "TipoOperacionSAT";
            }
        }

        public override string TotalUSD
        {
            get
            {
                return "TotalUSDSAT";
            }
        }

        /// <summary>
        /// Adding a field means a new constant above and a new override here, and the override
        /// compiles only if the base FieldNames declares that property virtual or abstract.
        /// </summary>
        public override string Version
        {
            get
            {
                return "VersionSAT";
            }
        }
    }
}
