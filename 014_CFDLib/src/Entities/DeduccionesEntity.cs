/*
 * Groups the deduction lines of a document with two stored totals. TotalGravado and TotalExento
 * are plain settable values that this class never recomputes from the list, so whoever fills the
 * list must keep them consistent. The list starts empty rather than null.
 */
using System.Collections.Generic;

namespace CFDLib.Entities
{
    public class DeduccionesEntity
    {
        public DeduccionesEntity()
        {
            this.totalExento=0;
            this.totalGravado = 0;
            deduccionEntity = new List<DeduccionEntity>();
        }

        #region Campos privados
        private decimal totalGravado;
        private decimal totalExento;
        private List<DeduccionEntity> deduccionEntity;
        #endregion

        #region Propiedades de la entidad
        public decimal TotalGravado
        {
            get
            {
                return this.totalGravado;
            }
            set
            {
                this.totalGravado=value;
            }
        }

        public decimal TotalExento
        {
            get
            {
                return this.totalExento;
            }
            set
            {
                this.totalExento=value;
            }
        }

        /// <summary>
        /// The setter replaces the whole list and also accepts null, after which this getter
        /// returns null.
        /// </summary>
        public List<DeduccionEntity> DeduccionEntity
        {
            get
            {
                return this.deduccionEntity;
            }
            set
            {
                this.deduccionEntity=value;
            }
        }
        #endregion
    }
}
