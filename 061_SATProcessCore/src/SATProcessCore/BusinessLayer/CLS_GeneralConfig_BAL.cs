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

        /// <summary>
        /// Connection of the book; empty reads the system database.
        /// </summary>
        public string ConnectionString
        {
            get { return GeneralConfigDAL.ConnectionString; }
            set { if (!string.IsNullOrEmpty(value)) GeneralConfigDAL.ConnectionString = value; }
        }

        /// <summary>
        /// The book of the CFDI master downloaded from the SAT, which the SAT master's data class works on.
        /// </summary>
        public string MaestraSatBookName
        {
            get { return "gMaestraSAT"; }
        }

        /// <summary>
        /// Stores the configuration: a new one (Id 0) is inserted, an existing one updated.
        /// </summary>
        public int Save(CLS_GeneralConfig_Info GeneralConfigInfo)
        {
            return GeneralConfigInfo.Id > 0 ? GeneralConfigDAL.Update(GeneralConfigInfo) : GeneralConfigDAL.Insert(GeneralConfigInfo);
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
