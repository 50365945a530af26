/*
 * Top of a three-level structure: CLS_INEEntity holds Version, TipoProceso, TipoComite, an
 * IdContabilidad and a list of CLS_Entidad, and each CLS_Entidad lists CLS_Contabilidad items. No
 * constructor is declared, so every string and the list are null, and IdContabilidad is zero,
 * until they are set.
 */
using System;
using System.Collections.Generic;

namespace CFDLib.Entities.INEConstruccion
{
    public class CLS_INEEntity
    {
        #region variable de Entidad
        private string _Version;
        private string _TipoProceso;
        private string _TipoComite;
        /// <summary>
        /// This IdContabilidad is separate from the ones in the nested CLS_Contabilidad items, and
        /// nothing here keeps them in step.
        /// </summary>
        private int _IdContabilidad;
        private List<CLS_Entidad> entidad;
        #endregion

        #region Propiedades de la entidad
        public string Version
        {
            get
            {
                return this._Version;
            }
            set
            {
                this._Version = value;
            }
        }
        public string TipoProceso
        {
            get
            {
                return this._TipoProceso;
            }
            set
            {
                this._TipoProceso = value;
            }
        }
        public string TipoComite
        {
            get
            {
                return this._TipoComite;
            }
            set
            {
                this._TipoComite = value;
            }
        }
        public int IdContabilidad
        {
            get
            {
                return this._IdContabilidad;
            }
            set
            {
                this._IdContabilidad = value;
            }
        }

        public List<CLS_Entidad> Entidad
        {
            get
            {
                return this.entidad;
            }
            set
            {
                this.entidad = value;
            }
        }

        #endregion
    }
}
