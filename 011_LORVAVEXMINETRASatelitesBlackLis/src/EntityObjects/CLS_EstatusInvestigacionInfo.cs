/*
 * Holds one investigation status and its description, plus a FielNames map of column names in
 * which only Id differs, mapping to NUM_DOC.
 */
namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects
{
    public class CLS_EstatusInvestigacionInfo {
        #region Properties

        public int Id { get; set; }
        public string Estatus { get; set; }
        public string Descripcion { get; set; }

        #endregion

        #region FielNames

        public class FielNames {
            public const string Id = "NUM_DOC";
            public const string Estatus = "Estatus";
            public const string Descripcion = "Descripcion";
        }

        #endregion
    }
}
