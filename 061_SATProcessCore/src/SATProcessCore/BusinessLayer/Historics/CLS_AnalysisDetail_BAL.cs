using System;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using SATProcessCore.DataLayer.Books;
using SATProcessCore.DataLayer.Historics;
using SATProcessCore.EntityObjects.Historics;

namespace SATProcessCore.BusinessLayer.Historics
{
    /// <summary>
    /// Months of a historic analysis and their incidents, over CLS_AnalysisDetail_DAL.
    /// </summary>
    public class CLS_AnalysisDetail_BAL
    {
        private readonly string TemplateVersion = "1.0.0.1";
        private readonly CLS_AnalysisDetail_DAL DetailDAL;
        private readonly CLS_Incidents_BAL IncidentsBAL;

        public CLS_AnalysisDetail_BAL(string ConnectionString = "")
        {
            DetailDAL = new CLS_AnalysisDetail_DAL(ConnectionString);
            IncidentsBAL = new CLS_Incidents_BAL(ConnectionString);
        }

        /// <summary>
        /// ID 0 inserts (reusing the month's row of the same analysis when there is one); any
        /// other ID updates. Returns the detail's ID.
        /// </summary>
        public int Save(CLS_AnalysisDetail_Info detail)
        {
            if (detail == null)
                throw new ArgumentNullException(nameof(detail));
            if (detail.ID == 0)
                detail.ID = DetailDAL.GetId(detail.Year, detail.MonthNumber, detail.AnalysisID);
            if (detail.ID == 0)
                return detail.ID = DetailDAL.Insert(detail);
            DetailDAL.Update(detail);
            return detail.ID;
        }

        /// <summary>
        /// Saves the month and then each of its incidents, linked to it.
        /// </summary>
        public int SaveDetailWithIncidents(CLS_AnalysisDetail_Info detail)
        {
            int id = Save(detail);
            if (detail.Incidents != null)
            {
                foreach (CLS_Incidents_Info incident in detail.Incidents)
                {
                    incident.AnalysisDetailID = id;
                    IncidentsBAL.Save(incident);
                }
            }
            return id;
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, CLS_AnalysisDetail_DAL.BookName, TemplateVersion,
                "AnalysisID,NUMERO,0", "StartDate,FECHA,0", "EndDate,FECHA,0", "Metadata,NUMERO,0", "Invoice,NUMERO,0", "WhoSolved,TEXTO,100",
                "Solved,SINO,0", "Result,TEXTO,4000", "Year,NUMERO,0", "Month,TEXTO,50", "MonthNumber,NUMERO,0", "DifferencesInEmited,SINO,0",
                "DifferencesInReceived,SINO,0", "Step,NUMERO,0", "DownloadedMetadata,SINO,0", "Downloaded,SINO,0", "Updated,SINO,0");
        }
    }
}
