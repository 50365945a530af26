namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer
{
    public class CLS_EstatusInvestigacionBAL
    {
    }
}
