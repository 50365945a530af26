namespace SATProcessCore.BusinessLayer.DownloadCenter
{
    public class CLS_RecalculatedValuesScheduledDocuments_BAL
    {
    }
}
