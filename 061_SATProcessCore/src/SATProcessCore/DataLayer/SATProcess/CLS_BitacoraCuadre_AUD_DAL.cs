namespace SATProcessCore.DataLayer.SATProcess
{
    public class CLS_BitacoraCuadre_AUD_DAL
    {
    }
}
