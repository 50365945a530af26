namespace SATProcessCore.BusinessLayer
{
    public class CLS_ExceptionsDictionary_BAL
    {
    }
}
