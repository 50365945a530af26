namespace SATProcessCore.BusinessLayer
{
    public class CLS_GeneralConfig_BAL
    {
    }
}
