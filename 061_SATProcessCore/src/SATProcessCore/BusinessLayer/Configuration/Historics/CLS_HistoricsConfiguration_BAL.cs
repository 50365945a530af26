namespace SATProcessCore.BusinessLayer.Configuration.Historics
{
    public class CLS_HistoricsConfiguration_BAL
    {
    }
}
