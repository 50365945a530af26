using System.Collections.Generic;
using CFDLib.Entities.Complementos;
using CFDLib.Entities.Complementos.PagoTerceros;
using CFDLib.Entities.Complementos.RecepcionPagos;
using CFDLib.Entities.ComercioExteriorConstruccion;
using CFDLib.Entities.INEConstruccion;
using CFDLib.Entities.Servicios_parciales_construccion;

namespace CFDLib.Entities.Cfd33
{
    /// <summary>
    /// The complements of a 3.3 invoice; each one present is written into cfdi:Complemento and
    /// into the original string.
    /// </summary>
    public class Complemento
    {
        public ImpuestosLocalesEntity ImpuestosLocales { get; set; }
        public CLS_RecepcionPagos RecepcionPagos { get; set; }
        public List<Complementos.Nomina12.NominaEntity> NominaEntity12 { get; set; }
        public NotariosPublicosEntity.NotariosPublicosEntity NotariosPublicos { get; set; }
        public VehiculoUsadoEntity VehiculoUsado { get; set; }
        public List<CLS_ServiciosParcialesEntity> ServiciosParciales { get; set; }
        public List<CLS_ComercioExteriorEntity> ComercioExterior { get; set; }
        public List<CLS_INEEntity> INEConstruccion { get; set; }
        public CLS_LeyendasFiscales LeyendasFiscales { get; set; }
    }

    /// <summary>The complement of a single concept.</summary>
    public class ComplementoConcepto
    {
        public CLS_PorCuentadeTerceros PorCuentadeTerceros { get; set; }
    }

    /// <summary>The CFDI this one relates to, and how.</summary>
    public class CfdiRelacionados
    {
        public string TipoRelacion { get; set; }
        public List<CfdiRelacionado> CfdiRelacionado { get; set; }
    }

    public class CfdiRelacionado
    {
        public string UUID { get; set; }
    }

    /// <summary>The customer's addenda of an invoice.</summary>
    public class Addenda
    {
    }
}
