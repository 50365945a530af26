namespace ServerZeroCore.EntityObjects
{
    public class CLS_TaskResult_Info
    {
    }
}
