/*
 * Carries one OtroPago record as a WCF message contract: four scalar members ordered 0 to 3, then
 * two nested entities that stay null unless a caller assigns them.
 */
using System.ServiceModel;

namespace CFDLib.Entities.Complementos.Nomina12 {
  /// <summary>
  /// IsWrapped = false makes WCF write the body members without an enclosing wrapper element.
  /// </summary>
  [MessageContract(WrapperName = "OtroPago", WrapperNamespace = "http://www.sat.gob.mx/nomina12", IsWrapped = false)]
  public class OtroPagoEntity {
    [MessageBodyMember(Name = "TipoOtroPago", Order = 0)]
    public string TipoOtroPago { get; set; }

    [MessageBodyMember(Name = "Clave", Order = 1)]
    public string Clave { get; set; }

    [MessageBodyMember(Name = "Concepto", Order = 2)]
    public string Concepto { get; set; }

    [MessageBodyMember(Name = "Importe", Order = 3)]
    public decimal Importe { get; set; }

    [MessageBodyMember(Name = "SubsidioAlEmpleo", Order = 4)] // 0..1
    public SubsidioAlEmpleoEntity SubsidioAlEmpleo { get; set; }

    [MessageBodyMember(Name = "CompensacionSaldosAFavor", Order = 5)] // 0..1
    public CompensacionSaldosAFavorEntity CompensacionSaldosAFavor { get; set; }
  }
}
