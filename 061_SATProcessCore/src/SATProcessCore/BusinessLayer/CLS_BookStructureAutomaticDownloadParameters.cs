namespace SATProcessCore.BusinessLayer
{
    public class CLS_BookStructureAutomaticDownloadParameters
    {
    }
}
