namespace SATProcessCore.DataLayer.Configuration.AutomaticDownloadParams
{
    public class CLS_AutomaticDownloadParams_DAL
    {
    }
}
