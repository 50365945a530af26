namespace ServerZeroCore.BusinessLayer
{
    public class CLS_Execution_BAL
    {
    }
}
