namespace SATProcessCore.EntityObjects.DownloadCenter
{
    public class CLS_DownloadCenterTemplateFields_Info
    {
    }
}
