/*
 * One-off or recurring execution, with Spanish display text.
 */
using System.ComponentModel;

namespace SATProcessCore.EntityObjects.Enums.DownloadCenter
{
    public enum eExecutionType
    {
        [Description("Única")]
        UNICA,
        [Description("Recurrente")]
        RECURRENTE

    }
}
