namespace SATProcessCore.EntityObjects.Enums
{
    /// <summary>
    /// Enum to define the ExecutableType
    /// </summary>
    public enum ExecutableType
    {
        /// <summary>
        /// Run as an executable or as a service.
        /// </summary>
        Exe,
        Service
    }
}
