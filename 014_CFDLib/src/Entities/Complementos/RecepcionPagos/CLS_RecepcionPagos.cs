using System;
using System.Collections.Generic;

namespace CFDLib.Entities.Complementos.RecepcionPagos
{
    /// <summary>
    /// CLS_RecepcionPagos Cls_RecepcionPagos
    /// </summary>
    public class CLS_RecepcionPagos
    {
        /// <summary>
        /// Instancia entidad RecepcionPagos
        /// </summary>
        private int _Id;

        private string _version;

        private List<CLS_Pago> _Pagos;

        private int _operacionId;

        /// <summary>
        /// The three operation ids default to 0. Nothing here requires more than one of them to be
        /// set or enforces any relation between them.
        /// </summary>
        private int _operacionBookId;

        private int _OperacionGenericId;

        /// <summary>
        /// Id
        /// </summary>
        public int Id { get => _Id; set => _Id = value; }

        /// <summary>
        /// Version
        /// </summary>
        public string Version { get => _version; set => _version = value; }

        /// <summary>
        /// Pagos
        /// </summary>
        public List<CLS_Pago> Pagos { get => _Pagos; set => _Pagos = value; }

        /// <summary>
        /// OperacionId
        /// </summary>
        public int OperacionId { get => this._operacionId; set => this._operacionId = value; }
        /// <summary>
        /// OperacionBookId
        /// </summary>
        public int OperacionBookId { get => _operacionBookId; set => _operacionBookId = value; }

        /// <summary>
        /// OperacionGenericId
        /// </summary>
        public int OperacionGenericId { get => _OperacionGenericId; set => _OperacionGenericId = value; }
    }
}
