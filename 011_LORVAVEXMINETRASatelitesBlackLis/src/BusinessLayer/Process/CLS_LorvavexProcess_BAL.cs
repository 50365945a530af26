namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.Business.Process
{
    /// <summary>
    /// Business access to the LorvavexProcess book; the processes only create it before they
    /// build their default process definition.
    /// </summary>
    public class CLS_LorvavexProcess_BAL
    {
    }
}
