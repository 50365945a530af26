/*
 * Nullable configured and calculated averages for issued and received volumes. ETipoPromedio
 * starts at 1, so 0 has no named member.
 */
namespace SATProcessCore.EntityObjects.Customers
{
    public interface IAverage
    {
        double? PromedioConfiguradoEmitido { get; set; }
        double? PromedioConfiguradoRecibido { get; set; }
        double? PromedioCalculadoEmitido { get; set; }
        double? PromedioCalculadoRecibido { get; set; }
        int? TipoPromedio { get; set; }
    }

    public enum ETipoPromedio
    {
        Calculado = 1,
        Configurado = 2
    }
}
