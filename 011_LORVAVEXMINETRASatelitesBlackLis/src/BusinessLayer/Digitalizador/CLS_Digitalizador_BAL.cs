namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Digitalizador
{
    public class CLS_Digitalizador_BAL
    {
    }
}
