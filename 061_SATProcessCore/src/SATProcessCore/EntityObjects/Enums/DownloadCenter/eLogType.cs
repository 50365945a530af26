/*
 * Log entry severity, where 0 is Undefined.
 */
namespace SATProcessCore.EntityObjects.Enums.DownloadCenter
{
    public enum eLogType
    {
        Undefined,
        Information,
        Warning,
        Error
    }
}
