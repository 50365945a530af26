namespace SATProcessCore.BusinessLayer.DownloadCenter
{
    public class CLS_RequiredModules_BAL
    {
    }
}
