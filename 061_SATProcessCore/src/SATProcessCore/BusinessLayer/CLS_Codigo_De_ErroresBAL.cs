namespace SATProcessCore.BusinessLayer
{
    public class CLS_Codigo_De_ErroresBAL
    {
    }
}
