namespace ServerZeroCore.Global
{
    public class Enumeradores
    {
        public enum ePeriodicidad
        {
        }

        public enum eReglasMensuales
        {
        }

        public enum eReglasGenerales
        {
        }

        public enum eUnidadesTiempo
        {
        }

        public static class StringEnum
        {
        }
    }
}
