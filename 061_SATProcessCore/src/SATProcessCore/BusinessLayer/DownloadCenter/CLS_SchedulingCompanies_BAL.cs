namespace SATProcessCore.BusinessLayer.DownloadCenter
{
    public class CLS_SchedulingCompanies_BAL
    {
    }
}
