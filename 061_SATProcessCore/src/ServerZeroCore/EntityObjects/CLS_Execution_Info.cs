namespace ServerZeroCore.EntityObjects
{
    public class CLS_Execution_Info
    {
    }
}
