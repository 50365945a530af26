/*
 * Holds one tax row of a voucher, like the retention entity but with an added tipoFactor text
 * field; amounts are float, and FieldNames maps each property to its column.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_ImpuestosTrasladosInfo
    {
        public int Id { get; set; }
        public int IdComprobante { get; set; }

        public string impuesto { get; set; } 
        public float tasa { get; set; }
        public float importe { get; set; } 
        public string tipoFactor { get; set; } 
        public float Base { get; set; } 
        public class FieldNames
        {
            /// <summary>
            /// Id maps to NUM_DOC, while every other constant here repeats its property name
            /// exactly, tipoFactor included.
            /// </summary>
            public const string Id = "NUM_DOC";
            public const string IdComprobante = "IdComprobante"; 

            public const string impuesto = "impuesto"; 
            public const string tasa = "tasa";
            public const string importe = "importe"; 
            public const string tipoFactor = "tipoFactor"; 
            public const string Base = "Base"; 
        }
    }
}
