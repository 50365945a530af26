/*
 * Holds one tax row of a voucher, tied to it through IdComprobante, with rate, amount and base
 * stored as float; FieldNames gives each property's column name.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_ImpuestosRetencionesInfo
    {
        public int Id { get; set; }
        public int IdComprobante { get; set; }

        public string impuesto { get; set; } 
        public float tasa { get; set; }
        public float importe { get; set; }
        public float Base { get; set; }
        public class FieldNames
        {
            /// <summary>
            /// Only Id has a column name that differs from its property name.
            /// </summary>
            public const string Id = "NUM_DOC";
            public const string IdComprobante = "IdComprobante"; 

            public const string impuesto = "impuesto"; 
            public const string tasa = "tasa";
            public const string importe = "importe"; 
            public const string Base = "Base"; 
        }
    }
}
