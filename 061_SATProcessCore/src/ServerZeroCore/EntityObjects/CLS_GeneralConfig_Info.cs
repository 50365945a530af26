namespace ServerZeroCore.EntityObjects
{
    public class CLS_GeneralConfig_Info
    {
    }
}
