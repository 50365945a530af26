namespace SATProcessCore.BusinessLayer.SystemResources
{
    public class CLS_CustomVerifyResources
    {
    }
}
