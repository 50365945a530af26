namespace SATProcessCore.BusinessLayer.Historics
{
    public class CLS_AnalysisDetail_BAL
    {
    }
}
