namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer
{
    public class CLS_BitacoraControl_LN_BAL
    {
    }
}
