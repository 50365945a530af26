namespace ServerZeroCore.EntityObjects
{
    public class CLS_ScheduledTask_Info
    {
    }
}
