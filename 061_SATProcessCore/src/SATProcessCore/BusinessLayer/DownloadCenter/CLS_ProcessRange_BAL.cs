namespace SATProcessCore.BusinessLayer.DownloadCenter
{
    public class CLS_ProcessRange_BAL
    {
    }
}
