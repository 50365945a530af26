namespace SATProcessCore.BusinessLayer.Permissions
{
    public class CLS_ProjectPermissionFactory_BAL
    {
    }
}
