namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.GeneralConfig
{
    public class CLS_ConfiguracionLNBAL
    {
    }
}
