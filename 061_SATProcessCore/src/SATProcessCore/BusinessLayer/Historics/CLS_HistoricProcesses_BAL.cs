namespace SATProcessCore.BusinessLayer.Historics
{
    public class CLS_HistoricProcesses_BAL
    {
    }
}
