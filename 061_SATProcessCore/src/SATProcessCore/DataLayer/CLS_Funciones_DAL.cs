namespace SATProcessCore.DataLayer
{
    public class CLS_Funciones_DAL
    {
    }
}
