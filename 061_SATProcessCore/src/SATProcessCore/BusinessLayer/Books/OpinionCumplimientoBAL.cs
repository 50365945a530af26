namespace SATProcessCore.BusinessLayer
{
    public class OpinionCumplimientoBAL
    {
    }
}
