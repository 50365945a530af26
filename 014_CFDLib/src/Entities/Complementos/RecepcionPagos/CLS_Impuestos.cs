/*
 * Groups a payment's tax totals with its withheld and transferred tax lines, held as an entry in
 * CLS_Pago.Impuestos.
 */
using System.Collections.Generic;

namespace CFDLib.Entities.Complementos.RecepcionPagos
{
    public class CLS_Impuestos
    {
        private int _Id;
        public int Id { get => _Id; set => _Id = value; }

        /// <summary>
        /// The totals are strings set separately from the lists, so they are never summed from
        /// Retenciones or Traslados.
        /// </summary>
        private string _TotalImpuestosRetenidos;//TotalImpuestosRetenidos
        public string TotalImpuestosRetenidos { get => _TotalImpuestosRetenidos; set => _TotalImpuestosRetenidos = value; }

        private string _TotalImpuestosTrasladados;//TotalImpuestosTrasladados
        public string TotalImpuestosTrasladados { get => _TotalImpuestosTrasladados; set => _TotalImpuestosTrasladados = value; }

        /// <summary>
        /// CLS_Retencion and CLS_Traslado resolve through this namespace, not the uninported
        /// PagoTerceros classes; both lists are null until assigned.
        /// </summary>
        private List<CLS_Retencion> _Retenciones;
        public List<CLS_Retencion> Retenciones { get => _Retenciones; set => _Retenciones = value; }

        private List<CLS_Traslado> _Traslados;
        public List<CLS_Traslado> Traslados { get => _Traslados; set => _Traslados = value; }

        private int _OperacionId;
        public int OperacionId { get => _OperacionId; set => _OperacionId = value; }
    }
}
