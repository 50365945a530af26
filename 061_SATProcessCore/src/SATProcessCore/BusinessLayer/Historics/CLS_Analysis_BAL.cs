using System;
using System.Collections;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using SATProcessCore.DataLayer.Books;
using SATProcessCore.DataLayer.Historics;
using SATProcessCore.EntityObjects.Historics;

namespace SATProcessCore.BusinessLayer.Historics
{
    /// <summary>
    /// Historic analyses of a project (book HistoricalAnalysis) with their months.
    /// </summary>
    public class CLS_Analysis_BAL
    {
        public const string BookName = "HistoricalAnalysis";
        private readonly string TemplateVersion = "1.0.0.1";
        private readonly CLS_BookTable Table;
        private readonly CLS_AnalysisDetail_DAL DetailDAL;
        private readonly CLS_AnalysisDetail_BAL DetailBAL;

        public CLS_Analysis_BAL(string ConnectionString = "")
        {
            Table = new CLS_BookTable(BookName, ConnectionString);
            DetailDAL = new CLS_AnalysisDetail_DAL(ConnectionString);
            DetailBAL = new CLS_AnalysisDetail_BAL(ConnectionString);
        }

        private CLS_Analysis_Info WithDetails(CLS_Analysis_Info analysis)
        {
            if (analysis == null)
                return new CLS_Analysis_Info { IsNullObject = true };
            analysis.Details = DetailDAL.GetEntityObjectList(analysis.ID);
            return analysis;
        }

        /// <summary>
        /// The analysis with its months; IsNullObject when it does not exist.
        /// </summary>
        public CLS_Analysis_Info GetEntityObject(int ID)
        {
            return WithDetails(CLS_BookTable.ToObject<CLS_Analysis_Info>(Table.SelectById(ID)));
        }

        /// <summary>
        /// The project's analysis of an execution of the historic process, with its months when
        /// withDetails; IsNullObject when the project had none.
        /// </summary>
        public CLS_Analysis_Info GetAnalysisByExecutionID(int ExecutionID, bool withDetails)
        {
            CLS_Analysis_Info analysis = CLS_BookTable.ToObject<CLS_Analysis_Info>(Table.SelectFirst("ExecutionID = @ExecutionID", new Hashtable { { "@ExecutionID", ExecutionID } }, "NUM_DOC DESC"));
            return withDetails || analysis == null ? WithDetails(analysis) : analysis;
        }

        /// <summary>
        /// ID 0 inserts; any other ID updates. Returns the analysis ID.
        /// </summary>
        public int Save(CLS_Analysis_Info analysis)
        {
            if (analysis == null)
                throw new ArgumentNullException(nameof(analysis));
            analysis.ID = Table.Save(analysis.ID, CLS_BookTable.ToFields(analysis));
            return analysis.ID;
        }

        /// <summary>
        /// Saves the analysis and then each month (with its incidents) linked to it.
        /// </summary>
        public int SaveAnalysisWithDetail(CLS_Analysis_Info analysis)
        {
            int id = Save(analysis);
            foreach (CLS_AnalysisDetail_Info detail in analysis.Details)
            {
                detail.AnalysisID = id;
                DetailBAL.SaveDetailWithIncidents(detail);
            }
            return id;
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, BookName, TemplateVersion, typeof(CLS_Analysis_Info));
        }
    }
}
