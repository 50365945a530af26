namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.Business.Process
{
    public class CLS_LorvavexProcess_BAL
    {
    }
}
