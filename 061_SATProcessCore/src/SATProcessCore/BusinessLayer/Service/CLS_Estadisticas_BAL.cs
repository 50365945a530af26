namespace SATProcessCore.BusinessLayer.Service
{
    public class CLS_Estadisticas_BAL
    {
    }
}
