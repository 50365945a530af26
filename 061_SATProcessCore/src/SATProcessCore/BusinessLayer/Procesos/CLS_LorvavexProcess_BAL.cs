namespace SATProcessCore.BusinessLayer.Procesos
{
    public class CLS_LorvavexProcess_BAL
    {
    }
}
