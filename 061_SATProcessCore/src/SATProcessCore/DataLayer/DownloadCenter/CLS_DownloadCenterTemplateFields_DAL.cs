namespace SATProcessCore.DataLayer.DownloadCenter
{
    public class CLS_DownloadCenterTemplateFields_DAL
    {
    }
}
