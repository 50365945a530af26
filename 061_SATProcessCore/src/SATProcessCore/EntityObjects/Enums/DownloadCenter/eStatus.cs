/*
 * Download schedule status. Values are implicit, from TOSTART (0) to RESCHEDULE (5), so inserting
 * a member would shift every later number. Description attributes hold the Spanish labels.
 */
using System.ComponentModel;

namespace SATProcessCore.EntityObjects.Enums.DownloadCenter
{
    public enum eStatus
    {
        [Description("Por iniciar")]
        TOSTART,
        [Description("En proceso")]
        INPROGRESS,
        [Description("Finalizado")]
        FINISHED,
        [Description("Error")]
        DOWNLOAD_ERROR,
        [Description("Reintentar")]
        RETRY,
        [Description("Reagendar")]
        RESCHEDULE
    }
}
