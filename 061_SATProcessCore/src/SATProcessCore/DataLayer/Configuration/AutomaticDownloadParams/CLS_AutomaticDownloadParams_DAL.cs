using SATProcessCore.BusinessLayer;
using SATProcessCore.DataLayer.Books;
using SATProcessCore.EntityObjects.AutomaticDownloadParams;
using SATProcessCore.Infraestructure.Repositories;

namespace SATProcessCore.DataLayer.Configuration.AutomaticDownloadParams
{
    /// <summary>
    /// The automatic download limits in their book (central database) and as the SATProcess web
    /// service gives them.
    /// </summary>
    public class CLS_AutomaticDownloadParams_DAL : IAutomaticDownloadParamsDAL
    {
        private readonly AutomaticDownloadParamsRepository repository;

        public CLS_AutomaticDownloadParams_DAL(string connectionString = "")
        {
            repository = new AutomaticDownloadParamsRepository(CLS_BookStructureAutomaticDownloadParameters.BookName, connectionString);
        }

        public void update(int id, IAutomaticDownloadParams payload)
        {
            repository.update(id, Copy(payload));
        }

        public void create(IAutomaticDownloadParams payload)
        {
            repository.create(Copy(payload));
        }

        public IAutomaticDownloadParamsInfo downloadParametersByWS()
        {
            return new AutomaticDownloadParamsWSRepository().findOne();
        }

        public IAutomaticDownloadParamsInfo findOne()
        {
            return CLS_BookTable.ToObject<AutomaticDownloadParamsInfo>(repository.findOne());
        }

        private static AutomaticDownloadParamsUpdate Copy(IAutomaticDownloadParams payload)
        {
            return new AutomaticDownloadParamsUpdate { LimiteCfdi = payload.LimiteCfdi, LimiteSolicitud = payload.LimiteSolicitud, TotalDivisiones = payload.TotalDivisiones };
        }
    }
}
