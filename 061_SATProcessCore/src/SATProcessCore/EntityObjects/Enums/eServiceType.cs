namespace SATProcessCore.EntityObjects.Enums
{
    /// <summary>
    /// Target environment of the service.
    /// </summary>
    public enum eServiceType
    {
        QA,
        Productive,
        TaskScheduler
    }
}
