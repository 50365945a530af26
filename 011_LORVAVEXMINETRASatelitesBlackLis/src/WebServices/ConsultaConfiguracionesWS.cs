namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.ValidateSettingsLN
{
    public class ConsultaConfiguracionesWS
    {
    }
}
