namespace SATProcessCore.EntityObjects.DownloadCenter
{
    public class CLS_SchedulingDocument_Info
    {
    }
}
