using System.Collections.Generic;
using SATProcessCore.DataLayer.Customers;
using SATProcessCore.EntityObjects.Customers;

namespace SATProcessCore.BusinessLayer.Configuration.InvoiceVolume.Services
{
    /// <summary>
    /// Customers with their invoice volume averages.
    /// </summary>
    public class CustomersService
    {
        private readonly ICustomerDAL CustomerDAL;

        public CustomersService(ICustomerDAL customerDAL)
        {
            CustomerDAL = customerDAL;
        }

        public List<ICustomerWithAverage> find()
        {
            return CustomerDAL.find();
        }
    }
}
