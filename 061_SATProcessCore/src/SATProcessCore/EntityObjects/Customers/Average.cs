
/*
 * Carries configured and calculated averages for issued and received items; TipoPromedio starts at
 * 1 unless set, while the four averages start null.
 */
namespace SATProcessCore.EntityObjects.Customers
{
    internal class Average : IAverage
    {
        public int? TipoPromedio { get; set; } = 1;
        public double? PromedioConfiguradoEmitido { get; set; }
        public double? PromedioConfiguradoRecibido { get; set; }
        public double? PromedioCalculadoEmitido { get; set; }
        public double? PromedioCalculadoRecibido { get; set; }
    }
}
