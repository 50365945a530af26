namespace SATProcessCore.BusinessLayer.Historics
{
    public class CLS_Notification_BAL
    {
    }
}
