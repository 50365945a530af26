namespace SATProcessCore.EntityObjects.Enums
{
    /// <summary>
    /// Enum to define the process status
    /// </summary>
    public enum ProcessStatus
    {
        /// <summary>
        /// Explicit values keep stored statuses stable.
        /// </summary>
        WAITING = 0,
        STARTING = 1,
        STOPING = 2,
        STOPED = 3,
        RUNNING = 4,
        UPDATE = 5,
        UPDATING = 6,
        UPDATED = 7
    }
}
