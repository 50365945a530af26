namespace SATProcessCore.EntityObjects.DownloadCenter
{
    public class CLS_ScheduledDocumentLog_Info
    {
    }
}
