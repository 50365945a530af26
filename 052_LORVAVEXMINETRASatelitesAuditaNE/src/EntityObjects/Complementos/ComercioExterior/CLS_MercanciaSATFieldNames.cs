/*
 * Names the merchandise fields, including identification, tariff fraction, customs quantity, unit
 * and unit value, dollar value and operation, with an SAT suffix. Each appears as a Fields
 * constant and as an override of the inherited FieldNames property, and the two return the same
 * literal.
 */
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior
{
    public class CLS_MercanciaSATFieldNames : CLS_Mercancia.FieldNames
    {
        public class Fields
        {
            /// <summary>
            /// Id holds Num_Doc, cased differently from the NUM_DOC used for Id elsewhere here, and
            /// has no overriding property, so it exists only as a constant.
            /// </summary>
            public const string Id = "Num_Doc";

            public const string NoIdentificacion = "NoIdentificacionSAT";

            public const string FraccionArancelaria = "FraccionArancelariaSAT";

            public const string CantidadAduana = "CantidadAduanaSAT";

            public const string UnidadAduana = "UnidadAduanaSAT";

            public const string ValorUnitarioAduana = "ValorUnitarioAduanaSAT";

            public const string ValorDolares = "ValorDolaresSAT";

            public const string OperacionId = "OperacionIdSAT";
        }

        /// <summary>
        /// The seven overrides match the Fields constants other than Id, one for one, so each
        /// literal must be kept equal to its constant.
        /// </summary>
        public override string NoIdentificacion
        {
            get
            {
                return "NoIdentificacionSAT";
            }
        }

        public override string FraccionArancelaria
        {
            get
            {
                return "FraccionArancelariaSAT";
            }
        }

        public override string CantidadAduana
        {
            get
            {
                return "CantidadAduanaSAT";
            }
        }

        public override string UnidadAduana
        {
            get
            {
                return "UnidadAduanaSAT";
            }
        }

        public override string ValorUnitarioAduana
        {
            get
            {
                return "ValorUnitarioAduanaSAT";
            }
        }

        public override string ValorDolares
        {
            get
            {
                return "ValorDolaresSAT";
            }
        }

        /// <summary>
        /// OperacionIdSAT matches the OperacionId string in the ComercioExterior and
        /// DescripcionEspecifica name classes.
        /// </summary>
        public override string OperacionId
        {
            get
            {
                return "OperacionIdSAT";
            }
        }
    }
}
