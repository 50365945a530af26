/*
 * Carries receptor data as a WCF message contract with nineteen members whose Order values run 0
 * to 18 and fix their sequence. Most members are strings; FechaInicioRelLaboral is a DateTime, two
 * salary members are decimals, and SubContrataciones is a list of nested entities. Nothing here
 * validates or formats any value.
 */
using System;
using System.Collections.Generic;
using System.ServiceModel;

namespace CFDLib.Entities.Complementos.Nomina12 {
  [MessageContract(WrapperName = "Receptor", WrapperNamespace = "http://www.sat.gob.mx/nomina12", IsWrapped = false)]
  public class ReceptorEntity {
    [MessageBodyMember(Name = "Curp", Order = 0)]
    public string Curp { get; set; }

    [MessageBodyMember(Name = "NumSeguridadSocial", Order = 1)]
    public string NumSeguridadSocial { get; set; }

    /// <summary>
    /// Order numbering continues after Curp and NumSeguridadSocial, so the numbers fix member order.
    /// </summary>
    [MessageBodyMember(Name = "FechaInicioRelLaboral", Order = 2)]
    public DateTime FechaInicioRelLaboral { get; set; }

    /// <summary>
    /// This is free text, and its non-ASCII name is used both for the property and for the member
    /// name.
    /// </summary>
    [MessageBodyMember(Name = "Antigüedad", Order = 3)]
    public string Antigüedad { get; set; }

    [MessageBodyMember(Name = "TipoContrato", Order = 4)]
    public string TipoContrato { get; set; }

    [MessageBodyMember(Name = "Sindicalizado", Order = 5)]
    public string Sindicalizado { get; set; }

    [MessageBodyMember(Name = "TipoJornada", Order = 6)]
    public string TipoJornada { get; set; }

    [MessageBodyMember(Name = "TipoRegimen", Order = 7)]
    public string TipoRegimen { get; set; }

    [MessageBodyMember(Name = "NumEmpleado", Order = 8)]
    public string NumEmpleado { get; set; }

    /// <summary>
    /// The optional string members from here on start null when unset.
    /// </summary>
    [MessageBodyMember(Name = "Departamento", Order = 9)] // 0..1
    public string Departamento { get; set; }

    [MessageBodyMember(Name = "Puesto", Order = 10)] // 0..1
    public string Puesto { get; set; }

    [MessageBodyMember(Name = "RiesgoPuesto", Order = 11)] // 0..1
    public string RiesgoPuesto { get; set; }

    [MessageBodyMember(Name = "PeriodicidadPago", Order = 12)] // 0..1
    public string PeriodicidadPago { get; set; }

    [MessageBodyMember(Name = "Banco", Order = 13)] // 0..1
    public string Banco { get; set; }

    [MessageBodyMember(Name = "CuentaBancaria", Order = 14)] // 0..1
    public string CuentaBancaria { get; set; }

    /// <summary>
    /// This member is marked optional, but a decimal cannot be null, so an unset value reads 0 and
    /// cannot be told apart from a real zero. The same holds for SalarioDiarioIntegrado.
    /// </summary>
    [MessageBodyMember(Name = "SalarioBaseCotApor", Order = 15)] // 0..1
    public decimal SalarioBaseCotApor { get; set; }

    [MessageBodyMember(Name = "SalarioDiarioIntegrado", Order = 16)] // 0..1
    public decimal SalarioDiarioIntegrado { get; set; }

    [MessageBodyMember(Name = "ClaveEntFed", Order = 17)]
    public string ClaveEntFed { get; set; }

    /// <summary>
    /// Serialized as a body member like the other members, and starts null.
    /// </summary>
    [MessageBodyMember(Name = "SubContrataciones", Order = 18)]
    public List<SubContratacionEntity> SubContrataciones { get; set; }
  }
}
