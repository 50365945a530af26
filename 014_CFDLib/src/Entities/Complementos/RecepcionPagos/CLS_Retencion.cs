namespace CFDLib.Entities.Complementos.RecepcionPagos
{
    /// <summary>
    /// CLS_Retencion Cls_Retencion
    /// </summary>
    public class CLS_Retencion
    {
        /// <summary>
        /// Instancia entidad Retencion
        /// </summary>
        private int _Id;
        private string _Impuesto;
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
        /// Importe
        /// </summary>
        public string Importe { get => _Importe; set => _Importe = value; }

        /// <summary>
        /// OperacionId
        /// </summary>
        public int OperacionId { get => _OperacionId; set => _OperacionId = value; }
    }
}
