/*
 * Holds one customer's identity, project and invoice averages. CLS_Division_BAL reads the emitted
 * and received pairs: it takes the calculated value when TipoPromedio is 1 and the configured
 * value otherwise.
 */
using SATProcessCore.EntityObjects.Customers;

namespace SATProcessCore.BusinessLayer.Configuration.InvoiceVolume
{
    internal class CustomerWithAverage : ICustomerWithAverage, ICustomer, IAverage
    {
        public int Id { get; set; }
        public string Rfc { get; set; }
        public string Nombre { get; set; }
        public double? PromedioConfigurado { get; set; }
        public double? PromedioCalculado { get; set; }
        public int? TipoPromedio { get; set; }
        public int ProjectId { get; set; }
        public double? PromedioConfiguradoEmitido { get; set; }
        public double? PromedioConfiguradoRecibido { get; set; }
        public double? PromedioCalculadoEmitido { get; set; }
        public double? PromedioCalculadoRecibido { get; set; }
    }
}
