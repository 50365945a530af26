using SATProcessCore.DataLayer.Configuration.AutomaticDownloadParams;
using SATProcessCore.EntityObjects.AutomaticDownloadParams;

namespace SATProcessCore.BusinessLayer.Configuration.AutomaticDownloadParams
{
    /// <summary>
    /// Limits of the automatic downloads, stored in the central database and refreshed from the
    /// SATProcess web service.
    /// </summary>
    public class CLS_AutomaticDownloadParams_BAL
    {
        private readonly IAutomaticDownloadParamsDAL DAL;

        public CLS_AutomaticDownloadParams_BAL(IAutomaticDownloadParamsDAL dal)
        {
            DAL = dal;
        }

        public IAutomaticDownloadParamsInfo findOne()
        {
            return DAL.findOne();
        }

        /// <summary>
        /// Reads the limits from the web service and stores them (creates the row the first time).
        /// </summary>
        public void downloadAndUpdateParametersByWS()
        {
            IAutomaticDownloadParamsInfo parameters = DAL.downloadParametersByWS();
            if (parameters == null)
                return;
            IAutomaticDownloadParamsInfo current = DAL.findOne();
            if (current == null)
                DAL.create(parameters);
            else
                DAL.update(current.Id, parameters);
        }
    }
}
