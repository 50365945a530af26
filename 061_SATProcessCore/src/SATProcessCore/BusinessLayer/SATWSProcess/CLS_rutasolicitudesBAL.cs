namespace SATProcessCore.BusinessLayer.SATWSProcess
{
    public class CLS_rutasolicitudesBAL
    {
    }
}
