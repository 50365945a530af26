/*
 * Carries the payroll 1.2 complement as a WCF message contract whose body is wrapped in a Nomina
 * element in the nomina12 namespace. Only members marked MessageBodyMember go into the body,
 * written in their Order values from 0 to 13, so Version and Total are left out. The constructor
 * sets Version to "1.2", and ShallowCopy returns a second object that shares the same child
 * entities and lists.
 */
using System;
using System.Collections.Generic;
using System.ServiceModel;
using CFDLib.Entities.Complementos.Generales;

namespace CFDLib.Entities.Complementos.Nomina12 {
  [MessageContract(WrapperName = "Nomina", WrapperNamespace = "http://www.sat.gob.mx/nomina12", IsWrapped = true)]
  public class NominaEntity {
    public NominaEntity() { Version = "1.2"; }

    public string Version { get; set; }

    [MessageBodyMember(Name = "tipoNomina", Order = 0)]
    public string TipoNomina { get; set; }

    [MessageBodyMember(Name = "fechaPago", Order = 1)]
    public DateTime FechaPago { get; set; }

    [MessageBodyMember(Name = "fechaInicialPago", Order = 2)]
    public DateTime FechaInicialPago { get; set; }

    [MessageBodyMember(Name = "fechaFinalPago", Order = 3)]
    public DateTime FechaFinalPago { get; set; }

    [MessageBodyMember(Name = "numDiasPagados", Order = 4)]
    public decimal NumDiasPagados { get; set; }

    [MessageBodyMember(Name = "totalPercepciones", Order = 5)]
    public decimal TotalPercepciones { get; set; }

    [MessageBodyMember(Name = "totalDeducciones", Order = 6)]
    public decimal TotalDeducciones { get; set; }

    [MessageBodyMember(Name = "totalOtrosPagos", Order = 7)]
    public decimal TotalOtrosPagos { get; set; }

    [MessageBodyMember(Name = "Emisor", Order = 8)] // 0..1
    public EmisorEntity Emisor { get; set; }

    [MessageBodyMember(Name = "Receptor", Order = 9)] // 0..1
    public ReceptorEntity Receptor { get; set; }

    [MessageBodyMember(Name = "Percepciones", Order = 10)] // 0..1
    public PercepcionesEntity Percepciones { get; set; }

    [MessageBodyMember(Name = "Deducciones", Order = 11)] // 0..1
    public DeduccionesEntity Deducciones { get; set; }

    [MessageBodyMember(Name = "Incapacidades", Order = 12)] // 0..n
    public List<IncapacidadEntity> Incapacidades { get; set; }

    [MessageBodyMember(Name = "OtrosPagos", Order = 13)] // 0..n
    public List<OtroPagoEntity> OtrosPagos { get; set; }

    [System.Xml.Serialization.XmlIgnore()]
    public decimal Total { get; set; }

    /// <summary>
    /// MemberwiseClone copies the decimals and dates by value, but Emisor, Receptor, Percepciones,
    /// Deducciones and both lists are shared, so editing a list in the copy also edits it in the
    /// original.
    /// </summary>
    public NominaEntity ShallowCopy() {
      return (NominaEntity)this.MemberwiseClone();
    }
  }
}
