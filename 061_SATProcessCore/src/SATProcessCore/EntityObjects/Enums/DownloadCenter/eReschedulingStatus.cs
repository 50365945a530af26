/*
 * Rescheduling outcome, with explicit values from None (0) to Error (4).
 */
namespace SATProcessCore.EntityObjects.Enums.DownloadCenter
{
    public enum eReschedulingStatus
    {
        None = 0,
        InvalidInformation = 1,
        ImpossibleToReschedule = 2,
        Done = 3,
        Error = 4
    }
}
