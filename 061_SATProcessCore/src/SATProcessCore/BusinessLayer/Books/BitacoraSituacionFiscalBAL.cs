namespace SATProcessCore.BusinessLayer
{
    public class BitacoraSituacionFiscalBAL
    {
    }
}
