namespace SATProcessCore.BusinessLayer.Historics
{
    public class CLS_SendResultsByEmail
    {
    }
}
