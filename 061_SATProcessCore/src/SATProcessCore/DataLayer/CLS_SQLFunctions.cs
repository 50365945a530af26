namespace SATProcessCore.DataLayer
{
    public class CLS_SQLFunctions
    {
    }
}
