/*
 * Collects a document's taxes as two lists, one of RetencionEntity and one of TrasladoEntity, plus
 * a stored total for each. The lists start empty while both totals start null, so a consumer can
 * tell an unset total from a zero one. The totals are set by callers and are never summed from the
 * lists here.
 */
using System.Collections.Generic;

namespace CFDLib.Entities
{
    public class ImpuestosEntity
    {
        public ImpuestosEntity()
        {
            this.retenciones = new List<RetencionEntity>();
            this.traslados = new List<TrasladoEntity>();
            this.totalImpuestosRetenidos = null;
            this.totalImpuestosTrasladados = null;
        }
        #region Campos privados
        private List<RetencionEntity> retenciones;
        private List<TrasladoEntity> traslados;
        /// <summary>
        /// The totals are double? rather than decimal, so they use binary floating point.
        /// </summary>
        private double? totalImpuestosRetenidos;
        private double? totalImpuestosTrasladados;
        #endregion

        #region Propiedades de la Entidad
        public List<RetencionEntity> Retenciones
        {
            get
            {
                return this.retenciones;
            }
            set
            {
                this.retenciones = value;
            }
        }

        public List<TrasladoEntity> Traslados
        {
            get
            {
                return this.traslados;
            }
            set
            {
                this.traslados = value;
            }
        }

        public double? TotalImpuestosRetenidos
        {
            get
            {
                return this.totalImpuestosRetenidos;
            }
            set
            {
                this.totalImpuestosRetenidos=value;
            }
        }

        public double? TotalImpuestosTrasladados
        {
            get
            {
                return this.totalImpuestosTrasladados;
            }
            set
            {
                this.totalImpuestosTrasladados=value;
            }
        }
        #endregion
    }
}
