namespace SATProcessCore.BusinessLayer
{
    public class BitacoraBAL
    {
    }
}
