namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.ValidateRFCNASA
{
    public class ValidacionWebService
    {
    }
}
