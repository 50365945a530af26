namespace ServerZeroCore.Global
{
    public static class Funciones
    {
    }
}
