namespace SATProcessCore.BusinessLayer.SystemResources
{
    public class CLS_Resources_BAL
    {
    }
}
