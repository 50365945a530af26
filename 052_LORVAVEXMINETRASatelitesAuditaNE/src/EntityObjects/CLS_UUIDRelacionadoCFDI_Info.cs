/*
 * Supplies this database's column names for the inherited CLS_UUIDRelacionadoCFDI_Info.FieldNames.
 * Each override returns a constant from DataBaseFieldNames, with Id mapped to "NUM_DOC" and the
 * other five fields keeping their own names.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    /// <summary>
    /// The class has no access modifier, so it is internal to this assembly.
    /// </summary>
    class CLS_UUIDRelacionadoCFDI_Info : LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_UUIDRelacionadoCFDI_Info.FieldNames
    {
        public override string Id
        {
            get { return DataBaseFieldNames.Id; }
        }

        public override string IdTipo
        {
            get { return DataBaseFieldNames.IdTipo; }
        }

        public override string TipoRelacion
        {
            get { return DataBaseFieldNames.TipoRelacion; }
        }

        public override string UUIDMaestra
        {
            get { return DataBaseFieldNames.UUIDMaestra; }
        }

        public override string IdOperacion
        {
            get { return DataBaseFieldNames.IdOperacion; }
        }

        public override string UUIDRelacionado
        {
            get { return DataBaseFieldNames.UUIDRelacionado; }
        }

        /// <summary>
        /// Unlike the overridden properties, these constants can be used where C# needs a
        /// compile-time value, such as switch labels or attribute arguments.
        /// </summary>
        public class DataBaseFieldNames
        {
            public const string Id = "NUM_DOC";
            public const string IdTipo = "IdTipo";
            public const string TipoRelacion = "TipoRelacion";
            public const string UUIDMaestra = "UUIDMaestra";
            public const string IdOperacion = "IdOperacion";
            public const string UUIDRelacionado = "UUIDRelacionado";
        }

    }
}
