namespace SATProcessCore.BusinessLayer.DownloadCenter
{
    public class CLS_ScheduledDocumentDetailLog_BAL
    {
    }
}
