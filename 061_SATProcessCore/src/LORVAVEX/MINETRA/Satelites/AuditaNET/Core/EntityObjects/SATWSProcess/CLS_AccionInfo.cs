/*
 * Row shape for an action record: an id, a numeric TAccion, a name and a description. FieldNames
 * gives the column names, with Id mapping to NUM_DOC.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess
{
    public class CLS_AccionInfo
    {
        #region - Properties -

        public int Id { get; set; }
        public double TAccion { get; set; }
        public string Accion { get; set; }
        public string Descripcion { get; set; }

        #endregion - Properties -

        #region - Nombre de campos en la base de datos -

        /// <summary>
        /// Column name for each property; only Id differs from its property name.
        /// </summary>
        public class FieldNames
        {
            public const string Id = "NUM_DOC";
            public const string TAccion = "TAccion";
            public const string Accion = "Accion";
            public const string Descripcion = "Descripcion";
        }

        #endregion - Nombre de campos en la base de datos -
    }
}
