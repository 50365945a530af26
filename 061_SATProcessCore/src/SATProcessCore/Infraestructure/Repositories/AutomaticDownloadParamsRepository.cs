using SATProcessCore.EntityObjects.AutomaticDownloadParams;
using SATProcessCore.Infraestructure.Database.ConsoftDB;

namespace SATProcessCore.Infraestructure.Repositories
{
    /// <summary>
    /// All CRUD behaviour comes from DefaultCrudConsoft, bound to the given book and connection
    /// string.
    /// </summary>
    public class AutomaticDownloadParamsRepository : DefaultCrudConsoft
    {
        public AutomaticDownloadParamsRepository(string bookName, string connectionString = "") : base(bookName, connectionString) {}
    }
}
