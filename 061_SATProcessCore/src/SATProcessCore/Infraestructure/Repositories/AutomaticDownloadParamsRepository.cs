using SATProcessCore.EntityObjects.AutomaticDownloadParams;
using SATProcessCore.Infraestructure.Database.MinetraDB;

namespace SATProcessCore.Infraestructure.Repositories
{
    /// <summary>
    /// All CRUD behaviour comes from DefaultCrudMinetra, bound to the given book and connection
    /// string.
    /// </summary>
    public class AutomaticDownloadParamsRepository : DefaultCrudMinetra
    {
        public AutomaticDownloadParamsRepository(string bookName, string connectionString = "") : base(bookName, connectionString) {}
    }
}
