namespace SATProcessCore.BusinessLayer.Historics
{
    public class CLS_Analysis_BAL
    {
    }
}
