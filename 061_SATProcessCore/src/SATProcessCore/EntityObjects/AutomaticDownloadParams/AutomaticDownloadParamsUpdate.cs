/*
 * Carries the same three limits as the info type, but without an Id.
 */
namespace SATProcessCore.EntityObjects.AutomaticDownloadParams
{
    class AutomaticDownloadParamsUpdate : IAutomaticDownloadParams
    {
        public int LimiteCfdi { get; set; }

        public int LimiteSolicitud { get; set; }

        public int TotalDivisiones { get; set; }
    }
}
