namespace SATProcessCore.DataLayer.MissingInvoices
{
    public class CLS_MissingInvoices_DAL
    {
    }
}
