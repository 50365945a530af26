namespace SATProcessCore.BusinessLayer.Configuration.AutomaticDownloadParams
{
    public class CLS_AutomaticDownloadParams_BAL
    {
    }
}
