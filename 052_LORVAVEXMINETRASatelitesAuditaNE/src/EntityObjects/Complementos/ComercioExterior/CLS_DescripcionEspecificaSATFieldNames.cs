/*
 * Names the marca, modelo, submodelo, serial number and operation fields with an SAT suffix, once
 * as constants in the nested Fields class and again as overrides of the inherited FieldNames
 * properties. Both forms return the same literal for each field.
 */
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior
{
    public class CLS_DescripcionEspecificaSATFieldNames : CLS_DescripcionEspecifica.FieldNames
    {
        /// <summary>
        /// Use these constants where a compile-time value is needed; they must match the override
        /// literals below.
        /// </summary>
        public class Fields
        {
            public const string Marca = "MarcaSAT";

            public const string Modelo = "ModeloSAT";

            public const string SubModelo = "SubModeloSAT";
            
            public const string NumeroSerie = "NumeroSerieSAT";

            public const string OperacionId = "OperacionIdSAT";
        }

        public override string Marca
        {
            get
            {
                return "MarcaSAT";
            }
        }

        public override string Modelo
        {
            get
            {
                return "ModeloSAT";
            }
        }

        public override string SubModelo
        {
            get
            {
                return "SubModeloSAT";
            }
        }

        public override string NumeroSerie
        {
            get
            {
                return "NumeroSerieSAT";
            }
        }

        /// <summary>
        /// OperacionIdSAT is the same string used for OperacionId in
        /// CLS_ComercioExteriorSATFieldNames and CLS_MercanciaSATFieldNames.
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
