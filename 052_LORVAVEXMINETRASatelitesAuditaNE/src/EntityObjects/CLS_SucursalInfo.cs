/*
 * Holds a branch's name, RFC, postal address parts, phone and issuing place, all as strings.
 * DataBaseFieldName gives the matching column names.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_SucursalInfo
    {
        public int Id { get; set; }

        public string Nombre { get; set; }
        public string RFC { get; set; }
        public string Calle { get; set; } 
        public string NoExterior { get; set; } 
        public string NoInterior { get; set; } 
        public string Referencia { get; set; } 
        public string Colonia { get; set; } 
        public string Localidad { get; set; } 
        public string Municipio { get; set; } 
        public string Estado { get; set; } 
        public string Pais { get; set; } 
        public string CodigoPostal { get; set; } 
        public string Telefono { get; set; }
        public string LugarExpedicion { get; set; }
        public class DataBaseFieldName
        {
            /// <summary>
            /// Id is the only constant without the m_ prefix and the only one whose value differs
            /// from its property name (NUM_DOC). Every m_ constant's value equals its property
            /// name, for example m_Calle gives "Calle".
            /// </summary>
            public const string Id = "NUM_DOC";

            public const string m_Nombre = "Nombre";
            public const string m_RFC = "RFC";
            public const string m_Calle = "Calle";
            public const string m_NoExterior = "NoExterior";
            public const string m_NoInterior = "NoInterior";
            public const string m_Referencia = "Referencia";
            public const string m_Colonia = "Colonia";
            public const string m_Localidad = "Localidad";
            public const string m_Municipio = "Municipio";
            public const string m_Estado = "Estado";
            public const string m_Pais = "Pais";
            public const string m_CodigoPostal = "CodigoPostal";
            public const string m_Telefono = "Telefono";
            public const string m_LugarExpedicion = "LugarExpedicion";
        }
    }
}
