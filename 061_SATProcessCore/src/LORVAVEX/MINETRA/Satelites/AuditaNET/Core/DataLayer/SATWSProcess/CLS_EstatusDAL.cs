namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess
{
    public class CLS_EstatusDAL
    {
    }
}
