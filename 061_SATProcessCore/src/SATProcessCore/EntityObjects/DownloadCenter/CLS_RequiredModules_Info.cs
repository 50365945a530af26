namespace SATProcessCore.EntityObjects.DownloadCenter
{
    public class CLS_RequiredModules_Info
    {
    }
}
