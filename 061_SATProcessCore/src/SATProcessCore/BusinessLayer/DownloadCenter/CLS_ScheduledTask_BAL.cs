namespace SATProcessCore.BusinessLayer.DownloadCenter
{
    public class CLS_ScheduledTask_BAL
    {
    }
}
