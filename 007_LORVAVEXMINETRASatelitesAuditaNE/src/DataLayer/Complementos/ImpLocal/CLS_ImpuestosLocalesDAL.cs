/*
 * Inherits all Guardata local-tax data access unchanged, adding only a constant SAT book name.
 */
using LORVAVEX.EVRERA;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Complementos.ImpLocal
{
    public class CLS_ImpuestosLocalesDAL : Guardata.Core.DataLayer.Complementos.CLS_ImpuestosLocalesDAL
    {
        public const string BookName = "ImpuestoLocalesSAT";
    }
}
