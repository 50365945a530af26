namespace SATProcessCore.BusinessLayer.SATProcess
{
    public class CLS_CuadresGlobales_AUD_BAL
    {
    }
}
