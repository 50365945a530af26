/*
 * Data-access contract for automatic download parameters. It creates or updates the parameters and
 * reads them either through findOne or downloadParametersByWS.
 */
using SATProcessCore.EntityObjects.AutomaticDownloadParams;

namespace SATProcessCore.DataLayer.Configuration.AutomaticDownloadParams
{
    public interface IAutomaticDownloadParamsDAL
    {
        /// <summary>
        /// The payload has no Id, so the record to change is identified by the separate id
        /// argument.
        /// </summary>
        void update(int id, IAutomaticDownloadParams payload);

        void create(IAutomaticDownloadParams payload);

        IAutomaticDownloadParamsInfo downloadParametersByWS();

        IAutomaticDownloadParamsInfo findOne();
    }
}
