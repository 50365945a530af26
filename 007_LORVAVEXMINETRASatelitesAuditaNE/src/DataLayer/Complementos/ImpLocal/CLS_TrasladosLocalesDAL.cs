/*
 * Inherits Guardata local-transfer data access unchanged, adding only a SAT book constant.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Complementos.ImpLocal
{
    public class CLS_TrasladosLocalesDAL : Guardata.Core.DataLayer.Complementos.CLS_TrasladosLocalesDAL
    {
        public const string BookName = "ImpuestosTrasladosLocalesSAT";
    }
}
