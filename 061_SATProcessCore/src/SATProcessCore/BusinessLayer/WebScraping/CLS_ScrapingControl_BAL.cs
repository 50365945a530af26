namespace SATProcessCore.BusinessLayer.WebScraping
{
    public class CLS_ScrapingControl_BAL
    {
    }
}
