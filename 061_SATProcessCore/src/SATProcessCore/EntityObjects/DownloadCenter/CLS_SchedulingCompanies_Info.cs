namespace SATProcessCore.EntityObjects.DownloadCenter
{
    public class CLS_SchedulingCompanies_Info
    {
    }
}
