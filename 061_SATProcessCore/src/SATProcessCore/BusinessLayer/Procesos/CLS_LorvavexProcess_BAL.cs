namespace SATProcessCore.BusinessLayer.Procesos
{
    /// <summary>
    /// Business object of the scheduled processes (CLS_LorvavexProcess_Info); the reconciliation
    /// process creates it before describing its own process.
    /// </summary>
    public class CLS_LorvavexProcess_BAL
    {
    }
}
