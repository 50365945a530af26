namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Digitalizador
{
    public class CLS_Digitalizador_Info
    {
    }
}
