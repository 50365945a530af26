/*
 * Inherits Guardata local-withholding data access unchanged, adding only a constant SAT book name.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Complementos.ImpLocal
{
    public class CLS_RetencionesLocalesDAL : Guardata.Core.DataLayer.Complementos.CLS_RetencionesLocalesDAL
    {
        public const string BookName = "ImpuestosRetencionesLocalesSAT";
    }
}
