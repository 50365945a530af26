namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Process
{
    public class CLS_LorvavexProcess_Info
    {
    }
}
