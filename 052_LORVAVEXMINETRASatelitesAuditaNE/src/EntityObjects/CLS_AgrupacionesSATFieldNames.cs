/*
 * Maps the inherited CLS_AgrupacionesInfo field names to the column names of this database. Each
 * overridden property returns a constant from the nested DataBaseFieldName class, so code that
 * asks the base FieldNames object for a column gets these values. Id maps to "Num_Doc", and every
 * other field keeps its own name with a "SAT" suffix.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_AgrupacionesSATFieldNames : LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_AgrupacionesInfo.FieldNames
    {
        public override string Descripcion { get { return CLS_AgrupacionesSATFieldNames.DataBaseFieldName.Descripcion; } }
        public override string Id { get { return CLS_AgrupacionesSATFieldNames.DataBaseFieldName.Id; } }
        public override string IsDefault { get { return CLS_AgrupacionesSATFieldNames.DataBaseFieldName.IsDefault; } }
        public override string Nombre { get { return CLS_AgrupacionesSATFieldNames.DataBaseFieldName.Nombre; } }
        public override string Origen { get { return CLS_AgrupacionesSATFieldNames.DataBaseFieldName.Origen; } }
        public override string ParentId { get { return CLS_AgrupacionesSATFieldNames.DataBaseFieldName.ParentId; } }
        public override string PrintFormaName { get { return CLS_AgrupacionesSATFieldNames.DataBaseFieldName.PrintFormaName; } }
        public override string TipoComprobante { get { return CLS_AgrupacionesSATFieldNames.DataBaseFieldName.TipoComprobante; } }

        /// <summary>
        /// These constants hold the actual column text, so renaming a column means editing only its
        /// constant here; the matching override above then returns the new name.
        /// </summary>
        public class DataBaseFieldName
        {
            public const string Id = "Num_Doc";
            public const string Nombre = "NombreSAT";
            public const string Descripcion = "DescripcionSAT";
            public const string PrintFormaName = "PrintFormaNameSAT";
            public const string ParentId = "ParentIdSAT";
            public const string Origen = "OrigenSAT";
            public const string TipoComprobante = "TipoComprobanteSAT";
            public const string IsDefault = "IsDefaultSAT";
        }
    }
}
