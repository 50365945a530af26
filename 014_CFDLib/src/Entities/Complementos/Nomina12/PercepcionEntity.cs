/*
 * Carries one Percepcion record as a WCF message contract whose Order values fix the member
 * sequence: three strings and two decimal amounts, then an optional nested entity and a list.
 */
using System.Collections.Generic;
using System.ServiceModel;

namespace CFDLib.Entities.Complementos.Nomina12 {
  [MessageContract(WrapperName = "Percepcion", WrapperNamespace = "http://www.sat.gob.mx/nomina12", IsWrapped = false)]
  public class PercepcionEntity {
    [MessageBodyMember(Name = "TipoPercepcion", Order = 0)]
    public string TipoPercepcion { get; set; }

    [MessageBodyMember(Name = "Clave", Order = 1)]
    public string Clave { get; set; }

    [MessageBodyMember(Name = "Concepto", Order = 2)]
    public string Concepto { get; set; }

    /// <summary>
    /// ImporteGravado and ImporteExento are independent decimals; nothing here adds them together,
    /// and either one reads 0 when never set.
    /// </summary>
    [MessageBodyMember(Name = "ImporteGravado", Order = 3)]
    public decimal ImporteGravado { get; set; }

    [MessageBodyMember(Name = "ImporteExento", Order = 4)]
    public decimal ImporteExento { get; set; }

    /// <summary>
    /// Order continues after ImporteExento, so these members follow the leading members
    /// in the sequence.
    /// </summary>
    [MessageBodyMember(Name = "AccionesOTitulos", Order = 5)] // 0..1
    public AccionesOTitulosEntity AccionesOTitulos { get; set; }

    /// <summary>
    /// The list starts null, not empty, so code reading it has to check for null before iterating.
    /// </summary>
    [MessageBodyMember(Name = "HorasExtra", Order = 6)] // 0..n
    public List<HorasExtraEntity> HorasExtra { get; set; }
  }
}
