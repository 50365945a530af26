namespace SATProcessCore.EntityObjects.Enums
{
    /// <summary>
    /// Keys of the notification processes of the service (their name is the execution key the
    /// notifications are configured under).
    /// </summary>
    public enum eNotificationProcess
    {
        SATPROCESS_RESOURCES_VERIFICATION
    }
}
