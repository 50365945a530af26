using System;
using SATProcessCore.DataLayer.Customers;
using SATProcessCore.DataLayer.SatCFDIDiario;
using SATProcessCore.EntityObjects.Customers;

namespace SATProcessCore.BusinessLayer.Configuration.InvoiceVolume.Services
{
    /// <summary>
    /// Calculated daily average of issued and received invoices of a project over the last three
    /// whole months (from its SAT_CFDI_Diario counts), stored in the project's customer record.
    /// Nothing changes while those months are not fully counted or the project has no customer.
    /// </summary>
    public class AutomaticDailyAverageVolume
    {
        private readonly ICustomerDAL CustomerDAL;

        public AutomaticDailyAverageVolume() : this(new CLS_Customer_DAL()) { }

        public AutomaticDailyAverageVolume(ICustomerDAL customerDAL)
        {
            CustomerDAL = customerDAL;
        }

        public void issued(int projectId)
        {
            Calculate(projectId, true);
        }

        public void received(int projectId)
        {
            Calculate(projectId, false);
        }

        private void Calculate(int projectId, bool issued)
        {
            ISatCFDIDiario daily = new CLS_SatCFDIDiario_DAL(projectId);
            if (!(issued ? daily.findLast3MonthIssued() : daily.findLast3MonthReceived()))
                return;
            ICustomerWithAverage customer = CustomerDAL.findByProject(projectId);
            if (customer == null)
                return;

            DateTime finalDate = new DateTime(DateTime.Today.Year, DateTime.Today.Month, 1).AddSeconds(-1);
            DateTime initialDate = new DateTime(finalDate.Year, finalDate.Month, 1).AddMonths(-2);
            if (issued)
                customer.PromedioCalculadoEmitido = daily.averageVolumeEmitted(initialDate, finalDate);
            else
                customer.PromedioCalculadoRecibido = daily.averageVolumeReceived(initialDate, finalDate);
            CustomerDAL.update(customer.Id, customer);
        }
    }
}
