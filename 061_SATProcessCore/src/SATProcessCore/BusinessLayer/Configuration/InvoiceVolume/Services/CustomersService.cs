namespace SATProcessCore.BusinessLayer.Configuration.InvoiceVolume.Services
{
    public class CustomersService
    {
    }
}
