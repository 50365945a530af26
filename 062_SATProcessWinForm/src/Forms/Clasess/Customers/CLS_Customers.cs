using System.Linq;
using SATProcessCore.DataLayer.Customers;

namespace SATProcessWinForm.Clasess.Customers
{
    /// <summary>
    /// Invoicing volume of the companies, as the configuration wizard checks it.
    /// </summary>
    public class CLS_Customers
    {
        /// <summary>
        /// True when there are companies and every one has its configured daily averages of
        /// issued and received invoices.
        /// </summary>
        public bool haveConfiguredAverageVolume()
        {
            var customers = new CLS_Customer_DAL().findAll();
            return customers.Any() && customers.All(x => x.PromedioConfiguradoEmitido.HasValue && x.PromedioConfiguradoRecibido.HasValue);
        }
    }
}
