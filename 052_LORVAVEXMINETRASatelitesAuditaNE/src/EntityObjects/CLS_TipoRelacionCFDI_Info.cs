/*
 * Supplies this database's column names for the inherited CLS_TipoRelacionCFDI_Info.FieldNames:
 * each override returns a constant from DataBaseFieldNames, with Id mapped to "NUM_DOC" and the
 * other fields keeping their own names.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    /// <summary>
    /// The class has no access modifier, so it is internal to this assembly.
    /// </summary>
    class CLS_TipoRelacionCFDI_Info : LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_TipoRelacionCFDI_Info.FieldNames
    {
        public override string Id
        {
            get { return DataBaseFieldNames.Id; }
        }

        public override string Tipo
        {
            get { return DataBaseFieldNames.Tipo; }
        }

        public override string UUIDMaestra
        {
            get { return DataBaseFieldNames.UUIDMaestra; }
        }

        public override string IdOperacion
        {
            get { return DataBaseFieldNames.IdOperacion; }
        }


        public class DataBaseFieldNames
        {
            public const string Id = "NUM_DOC";
            public const string Tipo = "Tipo";
            public const string UUIDMaestra = "UUIDMaestra";
            public const string IdOperacion = "IdOperacion";
        }

    }
}
