/*
 * Holds five decimal amounts as plain settable properties; unlike the sibling entities, it carries
 * no message contract attributes.
 */
using System.ServiceModel;

namespace CFDLib.Entities.Complementos.Nomina12 {
  public class JubilacionPensionRetiroEntity {
    public decimal TotalUnaExhibicion { get; set; }
    public decimal TotalParcialidad { get; set; }
    public decimal MontoDiario { get; set; }
    public decimal IngresoAcumulable { get; set; }
    public decimal IngresoNoAcumulable { get; set; }
  }
}
