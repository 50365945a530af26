namespace SATProcessCore.BusinessLayer.Historics
{
    /// <summary>
    /// The standard historic analysis: the steps of CLS_BaseAnalysis as they are.
    /// </summary>
    public class CLS_StandardAnalysis : CLS_BaseAnalysis
    {
        public CLS_StandardAnalysis(CLS_HistoricProcesses_BAL historicProcesses_BAL) : base(historicProcesses_BAL)
        {
        }
    }
}
