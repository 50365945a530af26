/*
 * Direct sync requests. Values 1 and 2 share names with IDownloadDocuments operations.
 */
namespace SATProcessCore.EntityObjects.Enums.DownloadCenter
{

    public enum eSyncProcessType
    {
        None = 0,
        ConstanciaSituacionFiscal = 1,
        OpinionCumplimiento = 2
    }
}
