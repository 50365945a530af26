/*
 * Holds one investigation status: an int Id, an Estatus string and its Descripcion, with FielNames
 * keys equal to the property names except Id, which maps to "NUM_DOC".
 */
using LORVAVEX.MINETRA.Tools;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69
{
    public class CLS_EstatusInvestigacionInfo
    {
        public class FielNames
        {
            public const string Id = "NUM_DOC";
            public const string Estatus = "Estatus";
            public const string Descripcion = "Descripcion";
        }
        public int Id { get; set; }
        public string Estatus { get; set; }
        public string Descripcion { get; set; }
    }
}
