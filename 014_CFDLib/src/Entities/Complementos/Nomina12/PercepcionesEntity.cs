/*
 * Carries the Percepciones group as a WCF message contract: five decimal totals in Order 0 to 4,
 * then the list of PercepcionEntity items and two optional nested entities. The totals are plain
 * properties that this class never derives from the list, so each holds whatever the caller sets.
 */
using System.Collections.Generic;
using System.ServiceModel;

namespace CFDLib.Entities.Complementos.Nomina12 {
  [MessageContract(WrapperName = "Percepciones", WrapperNamespace = "http://www.sat.gob.mx/nomina12", IsWrapped = false)]
  public class PercepcionesEntity {
    [MessageBodyMember(Name = "TotalSueldos", Order = 0)]
    public decimal TotalSueldos { get; set; }

    [MessageBodyMember(Name = "TotalSeparacionIndemnizacion", Order = 1)]
    public decimal TotalSeparacionIndemnizacion { get; set; }

    [MessageBodyMember(Name = "TotalJubilacionPensionRetiro", Order = 2)]
    public decimal TotalJubilacionPensionRetiro { get; set; }

    [MessageBodyMember(Name = "TotalGravado", Order = 3)]
    public decimal TotalGravado { get; set; }

    [MessageBodyMember(Name = "TotalExento", Order = 4)]
    public decimal TotalExento { get; set; }

    /// <summary>
    /// The member is named Percepcion, not after the plural property name.
    /// </summary>
    [MessageBodyMember(Name = "Percepcion", Order = 5)] // 1..n
    public List<PercepcionEntity> Percepciones { get; set; }

    [MessageBodyMember(Name = "JubilacionPensionRetiro", Order = 6)] // 0..1
    public JubilacionPensionRetiroEntity JubilacionPensionRetiro { get; set; }

    [MessageBodyMember(Name = "SeparacionIndemnizacion", Order = 7)] // 0..1
    public SeparacionIndemnizacionEntity SeparacionIndemnizacion { get; set; }
  }
}
