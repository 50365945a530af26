using System;
using System.Collections;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using SATProcessCore.DataLayer.Books;
using SATProcessCore.EntityObjects.WebScraping;

namespace SATProcessCore.BusinessLayer.WebScraping
{
    /// <summary>
    /// Daily count of the invoices each project downloads by web scraping (book ScrapingControl).
    /// </summary>
    public class CLS_ScrapingControl_BAL
    {
        public const string BookName = "ScrapingControl";
        private readonly string TemplateVersion = "1.0.0.1";
        private readonly CLS_BookTable Table;

        public CLS_ScrapingControl_BAL(string ConnectionString = "")
        {
            Table = new CLS_BookTable(BookName, ConnectionString);
        }

        /// <summary>
        /// Today's counter of the project; a new, available one (not saved yet) when today has
        /// none.
        /// </summary>
        public CLS_ScrapingControl_Info GetCurrentEntityObject(int ProjectId)
        {
            DateTime today = DateTime.Today;
            CLS_ScrapingControl_Info control = CLS_BookTable.ToObject<CLS_ScrapingControl_Info>(Table.SelectFirst(
                "ProjectId = @ProjectId AND CurrentDay >= @Today AND CurrentDay < @Tomorrow",
                new Hashtable { { "@ProjectId", ProjectId }, { "@Today", today }, { "@Tomorrow", today.AddDays(1) } }, "NUM_DOC DESC"));
            return control ?? new CLS_ScrapingControl_Info { ProjectId = ProjectId, CurrentDay = today, TotalDownloaded = 0, Available = true };
        }

        public int Save(CLS_ScrapingControl_Info ScrapingControlInfo)
        {
            if (ScrapingControlInfo == null)
                throw new ArgumentNullException(nameof(ScrapingControlInfo));
            ScrapingControlInfo.Id = Table.Save(ScrapingControlInfo.Id, CLS_BookTable.ToFields(ScrapingControlInfo));
            return ScrapingControlInfo.Id;
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, BookName, TemplateVersion, typeof(CLS_ScrapingControl_Info));
        }
    }
}
