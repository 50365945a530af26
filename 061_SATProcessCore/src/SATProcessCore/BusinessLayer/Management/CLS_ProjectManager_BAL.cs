namespace SATProcessCore.BusinessLayer.Management
{
    public class CLS_ProjectManager_BAL
    {
    }
}
