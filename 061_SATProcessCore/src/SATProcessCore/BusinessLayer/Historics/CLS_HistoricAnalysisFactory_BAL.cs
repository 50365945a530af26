namespace SATProcessCore.BusinessLayer.Historics
{
    public class CLS_HistoricAnalysisFactory_BAL
    {
    }
}
