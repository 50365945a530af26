namespace ServerZeroCore.EntityObjects
{
    /// <summary>
    /// Result of one performed task, collected per pass.
    /// </summary>
    public class CLS_TaskResult_Info
    {
    }
}
