namespace SATProcessCore.BusinessLayer.DownloadCenter
{
    public class CLS_DocumentType_BAL
    {
    }
}
