namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer
{
    public class CLS_HistorialVerificacionArticulo69BAL
    {
    }
}
