namespace SATProcessCore.BusinessLayer.SATWSProcess
{
    public class CLS_Repaso_BAL
    {
    }
}
