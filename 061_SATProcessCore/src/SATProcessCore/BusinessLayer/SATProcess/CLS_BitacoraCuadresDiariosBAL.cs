namespace SATProcessCore.BusinessLayer.SATProcess
{
    public class CLS_BitacoraCuadresDiariosBAL
    {
    }
}
