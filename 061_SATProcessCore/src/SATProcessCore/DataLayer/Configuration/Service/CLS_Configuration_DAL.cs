namespace SATProcessCore.DataLayer.Configuration.Service
{
    public class CLS_Configuration_DAL
    {
    }
}
