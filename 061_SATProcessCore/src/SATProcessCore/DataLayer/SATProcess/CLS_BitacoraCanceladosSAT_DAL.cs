namespace SATProcessCore.DataLayer.SATProcess
{
    public class CLS_BitacoraCanceladosSAT_DAL
    {
    }
}
