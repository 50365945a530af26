namespace SATProcessCore.BusinessLayer
{
    public class BitacoraOpinionCumplimientoBAL
    {
    }
}
