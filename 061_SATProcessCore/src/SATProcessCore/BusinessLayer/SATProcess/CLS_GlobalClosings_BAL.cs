namespace SATProcessCore.BusinessLayer.SATProcess
{
    public class CLS_GlobalClosings_BAL
    {
    }
}
