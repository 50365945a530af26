namespace SATProcessCore.DataLayer.Customers
{
    public class CLS_Customer_DAL
    {
    }
}
