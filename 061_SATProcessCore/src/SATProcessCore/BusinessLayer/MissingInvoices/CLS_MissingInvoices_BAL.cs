/*
 * Passes invoice lookups for a date range and company RFC straight through to a data-access object
 * created once per instance, and returns its lists unchanged.
 */
using System;
using System.Collections.Generic;
using SATProcessCore.DataLayer.MissingInvoices;
using SATProcessCore.EntityObjects.MissingInvoices;

namespace SATProcessCore.BusinessLayer.MissingInvoices
{
    public class CLS_MissingInvoices_BAL
    {
        private readonly CLS_MissingInvoices_DAL MissingDAL;

        public string ConnectionString { get; set; }

        public CLS_MissingInvoices_BAL(string ConnectionString = "")
        {
            // Null, empty or whitespace-only input is normalised to "" before it reaches the data
            // layer. ConnectionString then mirrors whatever the data layer ended up holding, so it
            // need not equal the argument.
            this.MissingDAL = String.IsNullOrWhiteSpace(ConnectionString) ? new CLS_MissingInvoices_DAL("") : new CLS_MissingInvoices_DAL(ConnectionString);
            this.ConnectionString = this.MissingDAL.ConnectionString;
        }

        public List<CLS_MissingInvoice_Info> GetMissingIssuedInvoices(DateTime startDate, DateTime endDate, string companyRFC)
        {
            return this.MissingDAL.GetMissingIssuedInvoices(startDate, endDate, companyRFC);
        }

        public List<CLS_MissingInvoice_Info> GetMissingReceivedInvoices(DateTime startDate, DateTime endDate, string companyRFC)
        {
            return this.MissingDAL.GetMissingReceivedInvoices(startDate, endDate, companyRFC);
        }
    }
}
