/*
 * Audience for a log entry: user, support, or both.
 */
namespace SATProcessCore.EntityObjects.Enums.DownloadCenter
{
    public enum eLogLevel
    {
        UserAndSupport,
        User,
        Support
    }
}
