namespace SATProcessCore.BusinessLayer.Historics
{
    public class CLS_HistoricalExecutionLog_BAL
    {
    }
}
