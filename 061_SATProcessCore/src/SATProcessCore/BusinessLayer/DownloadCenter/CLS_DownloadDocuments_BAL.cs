namespace SATProcessCore.BusinessLayer.DownloadCenter
{
    public class CLS_DownloadDocuments_BAL
    {
    }
}
