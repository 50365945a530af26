using SATProcessCore.EntityObjects.Enums;
using SATProcessCore.Exceptions.Historics;

namespace SATProcessCore.BusinessLayer.Historics
{
    /// <summary>
    /// Gives the analysis that runs a type of historic analysis for a project.
    /// </summary>
    public class CLS_HistoricAnalysisFactory_BAL
    {
        private readonly CLS_HistoricProcesses_BAL HistoricProcesses_BAL;

        public CLS_HistoricAnalysisFactory_BAL(CLS_HistoricProcesses_BAL historicProcesses_BAL)
        {
            HistoricProcesses_BAL = historicProcesses_BAL;
        }

        public CLS_BaseAnalysis GetAnalysisInstance(AnalysisType analysisType)
        {
            switch (analysisType)
            {
                case AnalysisType.Standard:
                    return new CLS_StandardAnalysis(HistoricProcesses_BAL);
                default:
                    throw new NotFoundAnalysisType(analysisType.ToString());
            }
        }
    }
}
