using System;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using SATProcessCore.BusinessLayer.DownloadCenter.Interfaces;
using SATProcessCore.DataLayer.Books;
using SATProcessCore.DataLayer.DownloadCenter;
using SATProcessCore.EntityObjects.DownloadCenter;
using SATProcessCore.EntityObjects.Enums.DownloadCenter;

namespace SATProcessCore.BusinessLayer.DownloadCenter
{
    /// <summary>
    /// Companies (projects) of each scheduled document, over CLS_SchedulingCompanies_DAL.
    /// </summary>
    public class CLS_SchedulingCompanies_BAL : ISchedulingCompanies
    {
        private readonly string TemplateVersion = "1.0.0.1";
        private readonly CLS_SchedulingCompanies_DAL SchedulingCompaniesDAL;

        public string ConnectionString { get { return SchedulingCompaniesDAL.ConnectionString; } set { SchedulingCompaniesDAL.ConnectionString = value; } }

        public CLS_SchedulingCompanies_BAL(string ConnectionString = "")
        {
            SchedulingCompaniesDAL = new CLS_SchedulingCompanies_DAL(ConnectionString);
        }

        public List<CLS_SchedulingCompanies_Info> GetEntityObjects() => SchedulingCompaniesDAL.GetEntityObjects();

        public CLS_SchedulingCompanies_Info GetEntityObject(int Id) => SchedulingCompaniesDAL.GetEntityObject(Id);

        public CLS_SchedulingCompanies_Info GetEntityObject(int SchedulingDocumentId, int CompanyId) => SchedulingCompaniesDAL.GetEntityObject(SchedulingDocumentId, CompanyId);

        public int UpdateStatus(int Id, eStatus Status) => SchedulingCompaniesDAL.UpdateStatus(Id, Status);

        public int UpdateStatusAndStartDate(int Id, eStatus Status, DateTime StartDate) => SchedulingCompaniesDAL.UpdateStatusAndStartDate(Id, Status, StartDate);

        public int UpdateStartDate(int Id, DateTime StartDate) => SchedulingCompaniesDAL.UpdateStartDate(Id, StartDate);

        public List<CLS_SchedulingCompanies_Info> GetSchedulingCompaniesBySchedulingDocumentId(int SchedulingDocumentId) => SchedulingCompaniesDAL.GetSchedulingCompaniesBySchedulingDocumentId(SchedulingDocumentId);

        public DataTable GetSchedulingCompanies(int SchedulingDocumentId) => SchedulingCompaniesDAL.GetSchedulingCompanies(SchedulingDocumentId);

        public DataTable GetSchedulingCompaniesById(int SchedulingDocumentId, int CompanyId) => SchedulingCompaniesDAL.GetSchedulingCompaniesById(SchedulingDocumentId, CompanyId);

        public CLS_SchedulingCompanies_Info GetEntityObject(DataRow row) => SchedulingCompaniesDAL.GetEntityObject(row);

        /// <summary>
        /// Id 0 inserts; any other Id updates. Returns the row's Id.
        /// </summary>
        public int Save(CLS_SchedulingCompanies_Info SchedulingDocumentInfo)
        {
            if (SchedulingDocumentInfo == null)
                throw new ArgumentNullException(nameof(SchedulingDocumentInfo));
            if (SchedulingDocumentInfo.Id == 0)
                return SchedulingDocumentInfo.Id = SchedulingCompaniesDAL.Insert(SchedulingDocumentInfo);
            SchedulingCompaniesDAL.Update(SchedulingDocumentInfo);
            return SchedulingDocumentInfo.Id;
        }

        public int LogicallyDelete(int Id) => SchedulingCompaniesDAL.LogicallyDelete(Id);

        public int Delete(int Id) => SchedulingCompaniesDAL.Delete(Id);

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, CLS_SchedulingCompanies_DAL.BookName, TemplateVersion, typeof(CLS_SchedulingCompanies_Info));
        }
    }
}
