namespace SATProcessCore.BusinessLayer.DownloadCenter
{
    public class CLS_DefaultDocumentTypeSchedules_BAL
    {
    }
}
