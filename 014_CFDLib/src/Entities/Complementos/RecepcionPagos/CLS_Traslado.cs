namespace CFDLib.Entities.Complementos.RecepcionPagos
{
    /// <summary>
    /// CLS_Traslado Cls_Traslado
    /// </summary>
    public class CLS_Traslado
    {
        /// <summary>
        /// Instancia entidad Traslado
        /// </summary>
        private int _Id;
        private string _Impuesto;
        private string _TipoFactor;
        private string _TasaOCuota;
        private string _Importe;
        private int _OperacionId;

        /// <summary>
        /// Id
        /// </summary>
        public int Id { get => _Id; set => _Id = value; }

        /// <summary>
        /// Impuesto
        /// </summary>
        public string Impuesto { get => _Impuesto; set => _Impuesto = value; }

        /// <summary>
        /// TipoFactor
        /// </summary>
        public string TipoFactor { get => _TipoFactor; set => _TipoFactor = value; }

        /// <summary>
        /// TasaOCuota
        /// </summary>
        public string TasaOCuota { get => _TasaOCuota; set => _TasaOCuota = value; }

        /// <summary>
        /// Importe
        /// </summary>
        public string Importe { get => _Importe; set => _Importe = value; }

        /// <summary>
        /// OperacionId
        /// </summary>
        public int OperacionId { get => _OperacionId; set => _OperacionId = value; }
    }
}
