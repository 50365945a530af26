namespace SATProcessCore.BusinessLayer
{
    public class ConstanciaSituacionFiscalBAL
    {
    }
}
