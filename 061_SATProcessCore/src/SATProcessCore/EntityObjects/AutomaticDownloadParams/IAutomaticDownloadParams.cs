/*
 * Download limits and division count, read and written through IAutomaticDownloadParamsDAL.
 */
namespace SATProcessCore.EntityObjects.AutomaticDownloadParams
{
    public interface IAutomaticDownloadParams
    {
        int LimiteCfdi { get; set; }

        int LimiteSolicitud { get; set; }

        int TotalDivisiones { get; set; }

    }
}
