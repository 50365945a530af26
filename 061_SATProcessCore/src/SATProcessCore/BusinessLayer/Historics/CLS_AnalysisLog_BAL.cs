namespace SATProcessCore.BusinessLayer.Historics
{
    public class CLS_AnalysisLog_BAL
    {
    }
}
