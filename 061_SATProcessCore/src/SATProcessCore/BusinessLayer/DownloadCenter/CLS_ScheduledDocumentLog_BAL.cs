namespace SATProcessCore.BusinessLayer.DownloadCenter
{
    public class CLS_ScheduledDocumentLog_BAL
    {
    }
}
