using System;
using System.Collections.Generic;
using SATProcessCore.EntityObjects.DownloadCenter;
using SATProcessCore.EntityObjects.Permissions;

namespace SATProcessCore.BusinessLayer.DownloadCenter
{
    /// <summary>
    /// Month ranges of a scheduled document per project and the way each is downloaded.
    /// </summary>
    public class CLS_ProcessRange_BAL
    {
        /// <summary>
        /// The document's period (its template fields), split by month for every project. The
        /// ranges go through the SAT web service; web scraping is left to the requests that the
        /// service marks for it afterwards.
        /// </summary>
        public List<CLS_ProcessRange_Info> IsPossibleByWebScraping(List<Project> projects, int SchedulingDocumentId)
        {
            List<CLS_ProcessRange_Info> result = new List<CLS_ProcessRange_Info>();
            if (projects == null)
                return result;

            CLS_DownloadCenterTemplateFields_Info fields = new CLS_DownloadCenterTemplateFields_BAL("").GetEntityObjectByIdDocumentoProgramado(SchedulingDocumentId);
            List<List<DateTime>> months = fields == null || fields.FechaInicial == DateTime.MinValue
                ? new List<List<DateTime>>()
                : new CLS_StandardSchedulingDocument(null, null, "").GenerateDateRangeByMonth(fields.FechaInicial, fields.FechaFinal);

            foreach (Project project in projects)
            {
                CLS_ProcessRange_Info range = new CLS_ProcessRange_Info { ProjectId = project.Id };
                foreach (List<DateTime> month in months)
                    range.DateRanges.Add(new RequestRange { StartDate = month[0], EndDate = month[1], ByWebService = true });
                result.Add(range);
            }
            return result;
        }
    }
}
