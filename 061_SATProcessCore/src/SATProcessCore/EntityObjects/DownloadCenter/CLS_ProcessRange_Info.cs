namespace SATProcessCore.EntityObjects.DownloadCenter
{
    public class CLS_ProcessRange_Info
    {
    }
}
