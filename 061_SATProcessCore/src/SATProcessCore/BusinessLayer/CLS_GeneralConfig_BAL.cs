using SATProcessCore.DataLayer;
using SATProcessCore.EntityObjects;

namespace SATProcessCore.BusinessLayer
{
    /// <summary>
    /// General configuration of a project's SAT downloads (book SATBrowserConfig), over
    /// CLS_GeneralConfig_DAL.
    /// </summary>
    public class CLS_GeneralConfig_BAL
    {
        private readonly CLS_GeneralConfig_DAL GeneralConfigDAL;

        /// <summary>
        /// An empty or absent connection string reads the system database.
        /// </summary>
        public CLS_GeneralConfig_BAL(string ConnectionString = null)
        {
            GeneralConfigDAL = new CLS_GeneralConfig_DAL();
            if (!string.IsNullOrEmpty(ConnectionString))
                GeneralConfigDAL.ConnectionString = ConnectionString;
        }

        public CLS_GeneralConfig_Info GetGeneralConfigInfo()
        {
            return GeneralConfigDAL.GetGeneralConfigInfo(GeneralConfigDAL.ConnectionString);
        }

        public CLS_GeneralConfig_Info GetGeneralConfigInfo(string ConnectionString)
        {
            return GeneralConfigDAL.GetGeneralConfigInfo(ConnectionString);
        }
    }
}
