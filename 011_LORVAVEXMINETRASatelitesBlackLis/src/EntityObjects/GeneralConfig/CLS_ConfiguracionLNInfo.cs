namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.GeneralConfig
{
    public class CLS_ConfiguracionLNInfo
    {
    }
}
