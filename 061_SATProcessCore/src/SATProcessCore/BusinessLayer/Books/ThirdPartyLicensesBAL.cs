namespace SATProcessCore.BusinessLayer
{
    public class ThirdPartyLicensesBAL
    {
    }
}
