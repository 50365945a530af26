namespace SATProcessCore.BusinessLayer.SATWSProcess
{
    public class CLS_Descarga_BAL
    {
    }
}
